Imports System.Web
Imports System.Web.Security

''' <summary>
''' Stand-in for the sign-in service. It checks no password: it signs in, with the site's forms
''' authentication, whatever user name it is given, and leads to survey1.aspx.
''' </summary>
Public Class SignInStub
    Implements IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim user = context.Request("user")
        If String.IsNullOrEmpty(user) Then
            context.Response.Write("<form><label>User name <input name=""user""></label> <button>Sign in</button></form>")
        Else
            FormsAuthentication.SetAuthCookie(user, False)
            context.Response.Redirect("/survey1.aspx")
        End If
    End Sub
End Class
