Namespace Passwordstate

    Public Class Audit

        ''' <summary>Stores an audit record with the time, the signed-in user and the address the request comes from.</summary>
        Public Shared Sub AddAuditing(ByVal Activity As String, ByVal Description As String, ByVal PasswordListID As Integer, ByVal PasswordID As Integer)
            Common.Query("INSERT INTO Auditing (Activity, Description, PasswordListID, PasswordID, UserID, IPAddress, AuditDate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, NOW())", _
                         Activity, Description, PasswordListID, PasswordID, HttpContext.Current.Session.Item("UserID"), Common.GetIPAddress())
        End Sub

    End Class

End Namespace
