' Stand-in for the larger program's first-factor forms login, which this project doesn't hold. It checks no
' password: it leaves in the session what that login leaves, loads the settings and sends the person on to the pin page.
Public Class StandInLogin
    Inherits System.Web.UI.Page

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If Request.QueryString("UserID") = "" Then
            Response.Write("<form>User ID <input name=""UserID"" /> Authentication option <input name=""Option"" value=""10"" /> <input type=""submit"" value=""Sign in"" /></form>")
            Return
        End If
        Session.Item("InitialFormsAuthOkay") = True
        Session.Item("UserID") = Request.QueryString("UserID")
        Session.Item("AuthenticateUsingOption") = If(Request.QueryString("Option"), "10")
        If Session.Item("LoginFailureCount") Is Nothing Then Session.Item("LoginFailureCount") = 0
        Passwordstate.SystemSetting.QuerySystemSettings()
        Response.Redirect("/logins/forms/temppincode.aspx")
    End Sub

End Class
