' Stand-in for the site's sign-in service, which is not part of this project: it signs in whatever
' user name it is given, with no password, and sends the browser on to the receipt page.
Public Class StandInLogin
    Inherits System.Web.UI.Page

    Protected Sub Login_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim user = Request.QueryString("user")
        If Not String.IsNullOrEmpty(user) Then
            System.Web.Security.FormsAuthentication.SetAuthCookie(user, False)
            Response.Redirect("/mailfaxreceipt.aspx")
        End If
    End Sub

End Class
