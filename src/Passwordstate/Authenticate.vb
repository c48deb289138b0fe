Namespace Passwordstate

    Public Class Authenticate

        ''' <summary>Puts the signed-in account's Temporary Pin Code email address, or "", into Session("TempPinCodeEmailAddress").</summary>
        Public Shared Sub QueryTemporaryPinCodeEmailAddress()
            Dim Session As HttpSessionState = HttpContext.Current.Session
            Dim Rows As DataRowCollection = Common.Query("SELECT TempPinCodeEmailAddress FROM Users WHERE UserID = @p0", Session.Item("UserID")).Rows
            Session.Item("TempPinCodeEmailAddress") = If(Rows.Count = 0, "", Rows(0)(0).ToString())
        End Sub

        ''' <summary>Counts a failed login in Session("LoginFailureCount") and records it in the audit trail.</summary>
        Public Shared Sub SendFailedLoginAttemptAlert(ByVal UserID As String, ByVal AuthenticationMethod As String)
            HttpContext.Current.Session.Item("LoginFailureCount") = CInt(HttpContext.Current.Session.Item("LoginFailureCount")) + 1
            Audit.AddAuditing("Login Attempt Failed", "Failed '" & AuthenticationMethod & "' login for UserID '" & UserID & "' from the IP Address '" & Common.GetIPAddress() & "'.", 0, 0)
        End Sub

    End Class

End Namespace
