''' <summary>Drives the started site over HTTP as a browser would: it keeps the cookies, reads redirects and posts the page back.</summary>
Public Class Browser

    Private Const PinPage As String = "/logins/forms/temppincode.aspx"
    Private Shared ReadOnly RunFolder As String = Path.Combine(AppContext.BaseDirectory, "../../../../.run")
    Private ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri("http://127.0.0.1:8080")}
    Public Page As String
    Public Location As String

    ''' <summary>Signs the user in at the first-factor stand-in, then opens the pin page with the query string.</summary>
    Public Sub New(Optional ByVal UserID As String = Nothing, Optional ByVal AuthenticateUsingOption As String = "10", Optional ByVal Query As String = "")
        If UserID IsNot Nothing Then Open("/logins/forms/login.aspx?UserID=" & UserID & "&Option=" & AuthenticateUsingOption)
        Open(PinPage & Query)
    End Sub

    Public Sub Open(ByVal Path As String)
        Read(Client.GetAsync(Path).Result)
    End Sub

    ''' <summary>Posts the page back as the control Target does, with the page's hidden fields and the pin box.</summary>
    Public Sub PostBack(ByVal Target As String, Optional ByVal PinCode As String = "")
        Dim Fields As New Dictionary(Of String, String)
        For Each Field As Match In Regex.Matches(Page, "<input type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""")
            Fields(Field.Groups(1).Value) = WebUtility.HtmlDecode(Field.Groups(2).Value)
        Next
        Fields("__EVENTTARGET") = Target
        Fields("PinCode") = PinCode
        Read(Client.PostAsync(PinPage, New FormUrlEncodedContent(Fields)).Result)
    End Sub

    Private Sub Read(ByVal Response As HttpResponseMessage)
        Location = Response.Headers.Location?.OriginalString
        Page = Response.Content.ReadAsStringAsync().Result
    End Sub

    ''' <summary>Runs a statement on the started database, as the README's mariadb command does.</summary>
    Public Shared Sub Sql(ByVal Statement As String)
        Process.Start("mariadb", {"--socket=" & Path.Combine(RunFolder, "db.sock"), "-uroot", "security", "-e", Statement}).WaitForExit()
    End Sub

    ''' <summary>The pin of the latest mail to the address that the start command's mail server printed.</summary>
    Public Shared Function MailedPin(ByVal Address As String) As String
        Dim Log As String = File.ReadAllText(Path.Combine(RunFolder, "mail.log"))
        Dim Mails As MatchCollection = Regex.Matches(Log, "To: " & Regex.Escape(Address) & "\r?\nSubject: Passwordstate Temporary Pin Code - (\S*)")
        Return Mails(Mails.Count - 1).Groups(1).Value
    End Function

End Class
