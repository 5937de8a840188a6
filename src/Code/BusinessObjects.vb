Namespace MinoLix.Web.BusinessObjects

    Public Enum PromotionType
        Tire = 1
    End Enum

    Public Enum PromotionCommClassType
        MiddleTire = 1
    End Enum

    Public Class UserLogin
        Public Enum Status
            Active = 1
        End Enum

        Public Property LoginName As String
        Public Property LoginStatus As Status
    End Class

    Public Class UserInformation
        Public Property UserID As String
    End Class

    Public Class Promotion
        Public Property PromotionID As Integer
        Public Property Name As String
    End Class

    ''' <summary>
    ''' An item of a drop-down: a vehicle make or model, or an answer to a survey question.
    ''' </summary>
    Public Class GenericListItem
        Public Property Value As String
        Public Property Text As String
    End Class

    Public Class SurveyQuestion
        Public Property Number As Integer
        Public Property Text As String
        Public Property Answers As New List(Of GenericListItem)
    End Class

    ''' <summary>
    ''' The step-1 values saved with a cart.
    ''' </summary>
    Public Class Step1Values
        Public Property CartID As Integer
        Public Property UserID As String
        Public Property PromotionID As Integer
    End Class

    Public Class Step1ValidationItems
        Public Property Valid As Integer
    End Class

End Namespace
