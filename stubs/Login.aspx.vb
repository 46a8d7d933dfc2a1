''' <summary>
''' Stand-in for the site's sign-in page, which is not part of this project: it issues the forms
''' authentication cookie for the user name in the query string ("user"), with no password, and
''' sends the user on to ReturnUrl, else to the default URL.
''' </summary>
Public Class Stubs_Login
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not String.IsNullOrEmpty(Request.QueryString("user")) Then
            ' Mono's RedirectFromLoginPage goes to /index.aspx instead of the default URL.
            FormsAuthentication.SetAuthCookie(Request.QueryString("user"), False)
            Response.Redirect(If(Request.QueryString("ReturnUrl"), FormsAuthentication.DefaultUrl), False)
        End If
    End Sub

End Class
