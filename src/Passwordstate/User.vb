Namespace Passwordstate

    Public Class User

        ''' <summary>Stores the time of the account's latest login.</summary>
        Public Shared Sub UpdateLastLoginDate(ByVal UserID As String)
            Common.Query("UPDATE Users SET LastLoginDate = NOW() WHERE UserID = @p0", UserID)
        End Sub

    End Class

End Namespace
