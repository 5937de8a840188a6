Imports System.Web.Profile

Namespace MinoLix.Web

    ''' <summary>
    ''' The site's profile; web.config names it in profile/@inherits.
    ''' </summary>
    Public Class ProfileCommon
        Inherits ProfileBase

        ''' <summary>
        ''' Stored through the profile under the key CartID. The getter converts the returned Object
        ''' to Integer.
        ''' </summary>
        Public Property CartID As Integer
            Get
                Return Me.GetPropertyValue("CartID")
            End Get
            Set(ByVal value As Integer)
                Me.SetPropertyValue("CartID", value)
            End Set
        End Property

        ''' <summary>
        ''' Uses the same pattern as CartID with its own key. Each key string must match a property
        ''' the profile configuration defines.
        ''' </summary>
        Public Property PromotionID As Integer
            Get
                Return Me.GetPropertyValue("PromotionID")
            End Get
            Set(ByVal value As Integer)
                Me.SetPropertyValue("PromotionID", value)
            End Set
        End Property
    End Class

End Namespace
