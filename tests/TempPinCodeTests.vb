' What the Temporary Pin Code page does, against the site that ./start runs (one class: the tests share the mail log, in turn).
Public Class TempPinCodeTests

    ''' <summary>
    ''' Tests put the minute count in front, so "5" &amp; StatusMinutes reads "5&lt;/span&gt;
    ''' minutes before the temporary Pin Code expires".
    ''' </summary>
    Private Const StatusMinutes As String = "</span> minutes before the temporary Pin Code expires"

    <Fact>
    Public Sub OpeningThePageStartsSendingThePinOrSaysWhyNot()
        Dim Alice As New Browser("alice")
        Assert.Matches("<title>\s*Security - Temporary Pin Code\s*</title>", Alice.Page)
        Assert.Contains("currently being emailed to '<strong>alice@example.com</strong>'", Alice.Page)
        ' The page first renders Timer2 enabled at 1000 ms; the tests post back as Timer2 to get
        ' the pin mailed.
        Assert.Contains("{""enabled"":true,""interval"":1000,""uniqueID"":""Timer2""}", Alice.Page)

        Dim Bob As New Browser("bob")
        Assert.Contains("You have not associated an Temporary Pin Code Email Address", Bob.Page)
        Assert.Matches("name=""PinCode""[^>]*disabled=""disabled""", Bob.Page)

        ' With no sign-in at all, the page only redirects to the root.
        Assert.Equal("/", New Browser().Location)
    End Sub

    <Fact>
    Public Sub AnotherAuthenticationOptionGoesToItsOwnPage()
        ' Option "5" instead of the default "10" redirects elsewhere, and the "?Page=2" query
        ' string is carried along.
        Assert.Equal("/logins/forms/google.aspx?Page=2", New Browser("alice", "5", "?Page=2").Location)
    End Sub

    <Fact>
    Public Sub Timer2MailsANewPinOrAlertsWhenTheMailCannotGo()
        Dim Alice As New Browser("alice")
        Alice.PostBack("Timer2")
        Assert.Matches("^[0-9]{6}$", Browser.MailedPin("alice@example.com"))
        Assert.Contains("5" & StatusMinutes, Alice.Page)
        Assert.Contains("{""enabled"":true,""interval"":1000,""uniqueID"":""Timer3""}", Alice.Page)

        Dim Carol As New Browser("carol")
        Carol.PostBack("Timer2")
        Assert.Contains("alert(""There is an issue sending emails", Carol.Page)
    End Sub

    <Fact>
    Public Sub TheMailedPinLogsOn()
        Dim Alice As New Browser("alice")
        Alice.PostBack("Timer2")
        Alice.PostBack("LogonButton", Browser.MailedPin("alice@example.com"))
        Assert.Equal("/", Alice.Location)
    End Sub

    <Fact>
    Public Sub BlankAndWrongPinsAreRefusedUntilTheLockout()
        Dim Alice As New Browser("alice")
        Alice.PostBack("Timer2")
        Alice.PostBack("LogonButton", "")
        Assert.Contains("Status: Pin Code cannot be blank.", Alice.Page)
        Alice.PostBack("LogonButton", "wrong")
        Assert.Contains("Status: Incorrect Pin Code", Alice.Page)
        ' After a wrong pin, the page runs the one-minute Timer1.
        Assert.Contains("{""enabled"":true,""interval"":60000,""uniqueID"":""Timer1""}", Alice.Page)
        Alice.PostBack("LogonButton", "wrong")
        ' Location is Nothing when no redirect comes back, so this wrong pin still leaves the page
        ' in place.
        Assert.Null(Alice.Location)
        Alice.PostBack("LogonButton", "wrong")
        Assert.Equal("/error/bruteforcelockout.aspx", Alice.Location)
        ' Opening the page again still redirects to the lockout page.
        Alice.Open("/logins/forms/temppincode.aspx")
        Assert.Equal("/error/bruteforcelockout.aspx", Alice.Location)
    End Sub

    <Fact>
    Public Sub ThePinRunsOutAMinuteATime()
        Dim Alice As New Browser("alice")
        Alice.PostBack("Timer2")
        Alice.PostBack("Timer3")
        Assert.Contains("{""enabled"":true,""interval"":60000,""uniqueID"":""Timer1""}", Alice.Page)
        ' Each Timer1 tick lowers the count by one, from 5 to 4, 3 and 2.
        For Minutes As Integer = 4 To 2 Step -1
            Alice.PostBack("Timer1")
            Assert.Contains(Minutes & StatusMinutes, Alice.Page)
        Next
        Alice.PostBack("Timer1")
        Assert.Contains("1</span> minute before", Alice.Page)
        Alice.PostBack("Timer1")
        Assert.Equal("/loggedout.aspx", Alice.Location)

        ' A pin of one minute, typed in after that minute with no ticks in between, logs out too.
        Browser.Sql("UPDATE SystemSettings SET TempPinCodeExpires = 1")
        ' Finally restores 5 even if sign-in fails. The login copies SystemSettings into the
        ' session, so this new session keeps its one-minute value.
        Try
            Alice = New Browser("alice")
        Finally
            Browser.Sql("UPDATE SystemSettings SET TempPinCodeExpires = 5")
        End Try
        Alice.PostBack("Timer2")
        ' 61 seconds passes the one-minute expiry with no Timer1 postback in between.
        Task.Delay(61000).Wait()
        Alice.PostBack("LogonButton", Browser.MailedPin("alice@example.com"))
        Assert.Equal("/loggedout.aspx", Alice.Location)
    End Sub

End Class
