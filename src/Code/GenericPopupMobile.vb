Imports System.Web.UI.WebControls

''' <summary>
''' Code of GenericPopupMobile.ascx: a message box that a page shows after a postback.
''' </summary>
Public Class GenericPopupMobile
    Inherits System.Web.UI.UserControl

    Public Enum PopUpButton
        OkOnly
    End Enum

    Public Enum PopUpIcon
        Information
    End Enum

    Protected WithEvents pnlPopup As Panel
    Protected WithEvents lblTitle As Label
    Protected WithEvents lblMessage As Label
    Protected WithEvents btnOK As Button

    ''' <summary>
    ''' Shows the popup with the icon as its CSS class and the OK button, which carries okArgument.
    ''' </summary>
    Public Sub ShowPopup(ByVal buttons As PopUpButton, ByVal icon As PopUpIcon, ByVal title As String, ByVal message As String, ByVal okArgument As String, ByVal cancelArgument As String)
        Me.pnlPopup.CssClass = "popup " + icon.ToString()
        Me.lblTitle.Text = title
        Me.lblMessage.Text = message
        Me.btnOK.CommandArgument = okArgument
        Me.btnOK.Visible = buttons = PopUpButton.OkOnly
        Me.pnlPopup.Visible = True
    End Sub

    Protected Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Me.pnlPopup.Visible = False
    End Sub
End Class
