''' <summary>
''' Sign-in page: stores the back end's token in the session, which every admin page checks.
''' </summary>
Public Class SignIn
    Inherits System.Web.UI.Page

    Protected Sub btnSignIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSignIn.Click
        Dim token = OM.LSPro.Login(txtUserName.Text, txtPassword.Text)
        If token Is Nothing Then
            lblError.Text = "Invalid user name or password."
            Return
        End If
        Session("AccessToken") = token
        Response.Redirect("Users.aspx")
    End Sub

End Class
