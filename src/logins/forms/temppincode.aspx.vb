Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Imports Telerik.Web.UI
Imports System.Drawing
Imports System.Net.Mail

Partial Public Class logins_forms_temppincode
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Everything below runs only on the first GET. On postbacks from the timers or the logon
        ' button, the session checks, the email address lookup and the start of the email timer
        ' are not repeated, so the pin code is emailed once per page load.
        If Not Page.IsPostBack Then
            ' Session.Timeout is in minutes, so 1440 keeps the session alive for 24 hours while
            ' the pin code flow is in progress.
            Session.Timeout = 1440

            litHead.Text = Environment.NewLine & Passwordstate.Common.ReturnCSSStyling()

            ' An empty BuildNo means the session was never set up by the site's normal entry path,
            ' so the user is sent back to the root before any session values below are relied on.
            If Session.Item("BuildNo") = "" Then
                Response.Redirect("/")
            End If

            ' This page is a second factor. Users who have not passed the first forms login step
            ' go back to the login page.
            If Session.Item("InitialFormsAuthOkay") = False Then
                Response.Redirect("/logins/forms/login.aspx")
            End If

            ' This runs before the lockout check and before any email work. A user whose
            ' configured option points to another second-factor page is redirected there, carrying
            ' the query string, and never gets a pin code from this page.
            CheckCorrectAuthenticationPage()

            ' The lockout check is repeated here so that a locked-out user who reloads this page
            ' is refused before a new pin code can be generated.
            If Session.Item("LoginFailureCount") >= Session.Item("BruteForceAttempts") Then
                HttpContext.Current.Response.Redirect("/error/bruteforcelockout.aspx", True)
            End If

            ' This lookup is expected to place the user's address in TempPinCodeEmailAddress,
            ' which the next line reads. An empty result disables the whole form.
            Passwordstate.Authenticate.QueryTemporaryPinCodeEmailAddress()

            If Session.Item("TempPinCodeEmailAddress") = "" Then
                LoginLabel.Text = "You have not associated an Temporary Pin Code Email Address with your Passwordstate account. Please ask your Security Administrator(s) of Passwordstate to pick a different authentication option for your account, so you're able to login and specify an email address under the 'Preferences' area."
                PinCode.Enabled = False
                LogonButton.Enabled = False
                LogonButton.OnClientClick = Nothing
                LogonButton.CssClass = "stLink2_Disabled"
                StatusLabel.Visible = False
            Else
                If HttpContext.Current.Session.Item("MailServer") = "" Then
                    LoginLabel.Text = "No Email Server has been specified for Passwordstate to use, preventing sending of the Temporary Pin Codes."
                    PinCode.Enabled = False
                    LogonButton.Enabled = False
                    LogonButton.OnClientClick = Nothing
                    LogonButton.CssClass = "stLink2_Disabled"
                    StatusLabel.Visible = False
                Else
                    LoginLabel.Text = "To authenticate with your Temporary Pin Code, please check your registered email address and enter the Pin Code below."

                    ' PinExpiresIn is the working countdown that Timer1_Tick decrements.
                    ' TempPinCodeExpires keeps the configured number of minutes for the email text
                    ' and for the expiry time.
                    Session.Item("PinExpiresIn") = Session.Item("TempPinCodeExpires")

                    StatusLabel.Text = "Your Temporary Pin Code is currently being emailed to '<strong>" & HttpUtility.HtmlEncode(Session.Item("TempPinCodeEmailAddress")) & "</strong>'."

                    ' Sending is deferred to Timer2's first tick, after the page has rendered. The
                    ' user sees the "being emailed" status while EmailPinCode runs on that
                    ' postback.
                    Timer2.Enabled = True
                End If
            End If

            Page.Title = HttpUtility.HtmlEncode(Session.Item("PageTitle"))
            DialogTitleLabel.Text = HttpUtility.HtmlEncode(Session.Item("DialogTitle"))

            If Session("DialogLogoFileName").ToString() <> "" Then
                Logo.Attributes("src") = "/images/logos/" & Session("DialogLogoFileName").ToString()
            End If
        End If

    End Sub

    ''' <summary>
    ''' This generates the pin, stores it in the session, emails it, sets its absolute expiry time
    ''' and starts the countdown through Timer3. Any failure is logged and shown as an alert instead
    ''' of being thrown.
    ''' </summary>
    Public Sub EmailPinCode()

        Dim MailFrom As String = ""
        Dim MailTo As String = ""
        ' Turning Timer2 off first means a slow or failing send still happens only once. Without
        ' this, each tick would generate and mail a new pin.
        Timer2.Enabled = False

        Dim objSmtpMail As MailMessage = Nothing
        Dim objSmtpClient As SmtpClient = Nothing

        Try

            Dim strBody As String

            ' Generate temporary pin code

            Dim TemporaryPinCode As String = ""
            ' The configured length is passed as both the minimum and the maximum, so every pin
            ' has exactly TempPinCodeLength characters.
            TemporaryPinCode = Passwordstate.RandomPassword.Generate(True, False, CInt(Session.Item("TempPinCodeLength")), CInt(Session.Item("TempPinCodeLength")), _
                                                        False, False, True, False, False, False, "", _
                                                        False, "", 0, 0, "P", "D", 0, "", False, "")
            ' The session copy is what LogonButton_Click compares against. It is overwritten on
            ' each send and cleared to "" after use or expiry.
            Session.Item("TemporaryPinCode") = TemporaryPinCode

            ' Set email parameters

            MailFrom = Session.Item("MB_SMTPAddress").ToString()
            MailTo = Session.Item("TempPinCodeEmailAddress").ToString()

            objSmtpClient = New SmtpClient()
            With objSmtpClient
                ' SmtpClient.Timeout is in milliseconds, so 300000 allows up to five minutes for
                ' the send.
                .Timeout = 300000
                .Host = Session.Item("MailServer").ToString()
                .Port = CInt(Session.Item("MailServerPort").ToString())
                ' EnableSsl is only switched on when the setting is exactly the string "True". Any
                ' other value leaves the client default.
                If Session.Item("MailTLS").ToString() = "True" Then .EnableSsl = True
                If Session.Item("MB_SendViaMB").ToString() = "True" Then
                    .UseDefaultCredentials = False
                    If Session.Item("MB_DomainName").ToString <> "" Then
                        .Credentials = New System.Net.NetworkCredential(Session.Item("MB_DomainName").ToString & "\" & Session.Item("MB_UserName").ToString, Session.Item("MB_Password").ToString)
                    Else
                        .Credentials = New System.Net.NetworkCredential(Session.Item("MB_UserName").ToString, Session.Item("MB_Password").ToString)
                    End If
                End If
                .DeliveryMethod = SmtpDeliveryMethod.Network
            End With

            objSmtpMail = New MailMessage()
            objSmtpMail.To.Clear()
            objSmtpMail.IsBodyHtml = True
            objSmtpMail.Subject = "Passwordstate Temporary Pin Code - " & Session.Item("TemporaryPinCode")

            ' Build up the email body

            strBody = "<span style=""font-family: 'verdana','sans-serif'; font-size: 1em;"">A Temporary Pin Code authentication request has been made using your Passwordstate account, from the IP Address of " & Passwordstate.Common.GetIPAddress() & ". "
            strBody = strBody & "If you believe this is in error, please ask your Passwordstate Security Administrators to investigate.<br><br>"
            strBody = strBody & "Please authenticate using the following details:<br><br>"
            strBody = strBody & "Temporary Pin Code: <strong>" & Session.Item("TemporaryPinCode") & "</strong><br>"

            If Session.Item("TempPinCodeExpires").ToString() = "1" Then
                strBody = strBody & "Pin Code Expires In: <strong>" & Session.Item("TempPinCodeExpires") & " minute</strong> (from the time this email was originally sent).<br><br>"
            Else
                strBody = strBody & "Pin Code Expires In: <strong>" & Session.Item("TempPinCodeExpires") & " minutes</strong> (from the time this email was originally sent).<br><br>"
            End If

            strBody = strBody & "Passwordstate " & Session.Item("Version").ToString() & " -  Secure Password Management.<br>"
            strBody = strBody & "<a href='" & Session.Item("SiteURL").ToString() & "'>" & Session.Item("SiteURL").ToString() & "</a>"
            strBody = strBody & "</span>"

            objSmtpMail.From = New MailAddress(MailFrom)
            objSmtpMail.To.Add(New MailAddress(MailTo))
            objSmtpMail.Body = strBody

            ' Send the email
            objSmtpClient.Send(objSmtpMail)
            ' The expiry time is computed only after Send returns. The window is counted from the
            ' actual send, for example 5 minutes after a send at 10:00 gives 10:05. If Send
            ' throws, this value and the countdown are never set.
            Session.Item("TemporaryPinCodeExpiresAt") = Now.AddMinutes(CInt(Session.Item("TempPinCodeExpires")))

            ' This picks singular or plural wording. A value of 1 gives "1 minute" and anything
            ' else gives "minutes".
            If Session.Item("PinExpiresIn") = "1" Then
                StatusLabel.Text = "You have <span style=""font-weight: 700; color: #CC0033;"">" & Session.Item("PinExpiresIn") & "</span> minute before the temporary Pin Code expires, at which time you will be logged out."
            Else
                StatusLabel.Text = "You have <span style=""font-weight: 700; color: #CC0033;"">" & Session.Item("PinExpiresIn") & "</span> minutes before the temporary Pin Code expires, at which time you will be logged out."
            End If

            ' Timer1 is not started directly. Timer3 fires once and hands over to Timer1, as shown
            ' in Timer3_Tick.
            Timer3.Enabled = True

        Catch ex As Exception
            Passwordstate.Common.AddDebugInfoDataNoRedirect("General Error", "Error Code = " & ex.Message.ToString() & ", StackTrace = " & ex.StackTrace.ToString(), "Error")
            RadAjaxManager1.Alert("There is an issue sending emails from Passwordstate. Please ask your Passwordstate Security Administrator(s) if the email settings on the screen Administration -> Passwordstate Administration -> System Settings are correct.")
        Finally
            ' Both objects are disposed in Finally, whether the send succeeded or failed part way,
            ' as long as they had been created.
            If objSmtpMail IsNot Nothing Then objSmtpMail.Dispose()
            If objSmtpClient IsNot Nothing Then objSmtpClient.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' This maps the user's configured authentication option to its page and redirects with the
    ''' current query string. The redirect passes True, which ends the response.
    ''' </summary>
    Public Sub CheckCorrectAuthenticationPage()

        Dim SelectedValue As String = CType(Session.Item("AuthenticateUsingOption"), String)

        Select Case SelectedValue

            Case "5"     ' Google Authenticator
                HttpContext.Current.Response.Redirect("/logins/forms/google.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)

            Case "6"     ' RSA SecurID
                HttpContext.Current.Response.Redirect("/logins/forms/securid.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)

            Case "7"     ' Scrambled Keypad
                HttpContext.Current.Response.Redirect("/logins/forms/scramble.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)

            ' "10" is this page's own option, so its empty body leaves the user here. VB cases do
            ' not fall through, so "12" is handled separately. Unlisted values also stay on this
            ' page.
            Case "10"    ' Temporary Pin Code
            Case "12"    ' AuthAnvil
                HttpContext.Current.Response.Redirect("/logins/forms/authanvil.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)

            Case "14"    ' Duo
                HttpContext.Current.Response.Redirect("/logins/forms/duo.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)

            Case "16"    ' Safenet
                HttpContext.Current.Response.Redirect("/logins/forms/safenet.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)

            Case "18"    ' OTP - Email/SMS
                HttpContext.Current.Response.Redirect("/logins/otp.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)

            Case "19"   ' 'Windows Authentication'
                HttpContext.Current.Response.Redirect("/default.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)

            Case "21"   ' 'Radius'
                HttpContext.Current.Response.Redirect("/logins/radius.aspx?" & HttpContext.Current.Request.QueryString.ToString(), True)

        End Select

    End Sub

    Protected Sub LogonButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LogonButton.Click

        litHead.Text = Environment.NewLine & Passwordstate.Common.ReturnCSSStyling()
        StatusLabel.Text = "Status: Awaiting Login"
        StatusLabel.ForeColor = Color.FromArgb(119, 119, 119)

        ' The countdown is paused while the pin is checked. It is only re-enabled on the blank or
        ' incorrect paths, because success and expiry both redirect away.
        Timer1.Enabled = False

        ' The blank check also prevents a match against a stored pin that is empty. That happens
        ' when the pin was already used, has expired, or was never sent, since CStr(Nothing) is
        ' "".
        If PinCode.Text = "" Then
            StatusLabel.Text = "Status: Pin Code cannot be blank."
            StatusLabel.ForeColor = Color.Red
            Timer1.Enabled = True
        Else
            If CStr(Session.Item("TemporaryPinCode")) = PinCode.Text Then

                ' An expired pin is cleared before the redirect. Response.Redirect ends the
                ' response, so the login steps below do not run.
                If Now > Session.Item("TemporaryPinCodeExpiresAt") Then
                    ' Pin number has expired
                    Session.Item("TemporaryPinCode") = ""
                    Response.Redirect("/loggedout.aspx")
                End If

                Passwordstate.SystemSetting.QuerySystemSettings()

                Session.Item("Authenticated") = "True"
                ' A successful login resets the failure counter and clears the pin, so the same
                ' code cannot be entered a second time.
                Session.Item("LoginFailureCount") = 0
                Session.Item("TemporaryPinCode") = ""

                Passwordstate.Audit.AddAuditing("Login Attempt Succeeded", "Successful 'Temporary Pin Code' login for UserID '" & Session.Item("UserID") & "' from the IP Address '" & Passwordstate.Common.GetIPAddress() & "'.", 0, 0)

                Passwordstate.User.UpdateLastLoginDate(Session.Item("UserID"))

                ' With no query string the user goes to the site root. Otherwise the query string
                ' is passed to default.aspx, for example "?id=5" becomes "/default.aspx?id=5".
                If Request.QueryString.ToString() = "" Then
                    Response.Redirect("/")
                Else
                    Response.Redirect("/default.aspx?" & Request.QueryString.ToString())
                End If

            Else

                ' A wrong pin clears the authenticated flag and the cached home page records, so
                ' no earlier state survives a failed attempt.
                Session.Item("Authenticated") = ""
                Session.Item("HomePage_Records") = Nothing
                StatusLabel.Text = "Status: Incorrect Pin Code"
                StatusLabel.ForeColor = Color.Red
                Timer1.Enabled = True

                Passwordstate.Authenticate.SendFailedLoginAttemptAlert(Session.Item("UserID"), "Temporary Pin Code")

                ' The lockout is checked after the alert call, so a failure count updated during
                ' that call is seen here.
                If Session.Item("LoginFailureCount") >= Session.Item("BruteForceAttempts") Then
                    HttpContext.Current.Response.Redirect("/error/bruteforcelockout.aspx", True)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Each tick takes one off PinExpiresIn. Starting from 3, the ticks show 2, then "1 minute",
    ''' then reach 0, which clears the pin and logs the user out.
    ''' </summary>
    Protected Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick

        ' This is a second guard that keeps the one-shot hand-over timer off once the countdown
        ' has started.
        Timer3.Enabled = False
        Session.Item("PinExpiresIn") = CInt(Session.Item("PinExpiresIn")) - 1
        StatusLabel.ForeColor = Color.Black

        If Session.Item("PinExpiresIn") = "0" Then

            ' Pin number has expired
            Session.Item("TemporaryPinCode") = ""
            Response.Redirect("/loggedout.aspx")

        ElseIf Session.Item("PinExpiresIn") = "1" Then
            StatusLabel.Text = "You have <span style=""font-weight: 700; color: #CC0033;"">" & Session.Item("PinExpiresIn") & "</span> minute before the temporary Pin Code expires, at which time you will be logged out."
        Else
            StatusLabel.Text = "You have <span style=""font-weight: 700; color: #CC0033;"">" & Session.Item("PinExpiresIn") & "</span> minutes before the temporary Pin Code expires, at which time you will be logged out."
        End If

    End Sub

    ''' <summary>
    ''' Timer2 is enabled only by the first load, and EmailPinCode disables it at once. Its tick
    ''' therefore triggers the send a single time.
    ''' </summary>
    Protected Sub Timer2_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer2.Tick
        EmailPinCode()
    End Sub

    ''' <summary>
    ''' This acts as a one-shot relay. It turns itself off and starts the repeating countdown timer
    ''' after the email has been sent.
    ''' </summary>
    Protected Sub Timer3_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer3.Tick
        Timer3.Enabled = False
        Timer1.Enabled = True
    End Sub

End Class
