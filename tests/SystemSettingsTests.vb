''' <summary>
''' The System Settings step as its user drives it: through the page on its host (host.sh test).
''' </summary>
Public Class SystemSettingsTests

    ''' <summary>
    ''' xUnit builds a new instance of this class for every test, so each test starts after its own
    ''' Host.Run("reset") and sees a freshly reset site and database.
    ''' </summary>
    Public Sub New()
        Host.Run("reset")
    End Sub

    ''' <summary>
    ''' Posts a Next click with a matching Emergency Access password pair, then the caller's extra
    ''' name-value pairs appended in the same flat alternating list; returns the same browser so the
    ''' caller can read Location or Html afterwards.
    ''' </summary>
    Private Shared Function NextWithPasswords(ByVal browser As Browser, ByVal ParamArray changes As String()) As Browser
        browser.Post({"__EVENTTARGET", "NextButton", "EmergencyAccessPassword", "Emergency-1", "ConfirmPassword", "Emergency-1"}.Concat(changes).ToArray())
        Return browser
    End Function

    <Fact>
    Public Sub Open_RendersTheFormAndLogsTheLoad()
        ' Constructing a Browser already gives the rendered page, since its Html is read at once
        ' with no request made here.
        Dim page As New Browser()

        Assert.Contains("<span id=""URLLabel"">http://localhost:8080/emergency</span>", page.Html)
        Assert.Contains(">System Settings</span>", page.Html)
        ' Input returns an empty string for an absent element (see the Forms case below), so a
        ' non-empty result proves each field was rendered.
        For Each id As String In {"AuthenticationMedthod_0", "ADDomainLDAP", "WindowsSyncUserID", "FIPSMode_0", "EmergencyAccessPassword", "ConfirmPassword", "EmailServer", "PortNumber", "ProxyServer", "ProxyPassword"}
            Assert.NotEqual("", page.Input(id))
        Next
        Assert.Contains("id=""NextButton""", page.Html)
        ' off a domain RootDSE is not bound and the AD fields stay blank
        Assert.Equal("", Browser.Attribute(page.Input("ADDomainLDAP"), "value"))
        ' The regex needs a timestamped start line followed by a finish line on the next line;
        ' \r?\n accepts either line ending.
        Dim log As String = File.ReadAllText(Path.Combine(Host.SiteDir, "App_Data", "InstallLog.txt"))
        Assert.Matches("\d{4}-\d\d-\d\d \d\d:\d\d:\d\d System Settings page starting to load\.\r?\n.* System Settings page finished loading\.", log)
    End Sub

    <Fact>
    Public Sub Open_AtAnotherStage_RedirectsToTheSetupStage()
        ' Host.Row also runs statements that return nothing; moving the stage off "System
        ' Settings" should make the page send the browser to the stage router.
        Host.Row("UPDATE SystemSettings SET SetupStage = 'Create Admin Account'")

        Assert.Equal("/setup/setupstage.aspx", New Browser().Location)
    End Sub

    <Fact>
    Public Sub SwitchingAuthentication_TogglesTheADFields_AndKeepsTypedPasswords()
        Dim page As New Browser()

        ' This is a postback on the authentication radio list, not Next, so mismatched passwords
        ' are not validated here and must come back exactly as typed.
        page.Post("AuthenticationMedthod", "Forms", "EmergencyAccessPassword", "Typed-1", "ConfirmPassword", "Typed-2")
        For Each id As String In {"ADDomainNetBIOS", "ADDomainLDAP", "WindowsSyncUserID", "WindowsSyncPassword"}
            Assert.Contains("disabled=""disabled""", page.Input(id))
        Next
        ' In Forms mode the account check button is not rendered at all, rather than disabled.
        Assert.Equal("", page.Input("CheckPasswordButton1"))
        Assert.Equal("Typed-1", Browser.Attribute(page.Input("EmergencyAccessPassword"), "value"))
        Assert.Equal("Typed-2", Browser.Attribute(page.Input("ConfirmPassword"), "value"))

        page.Post("AuthenticationMedthod", "AD")
        Assert.DoesNotContain("disabled=", page.Input("WindowsSyncUserID"))
        Assert.NotEqual("", page.Input("CheckPasswordButton1"))
    End Sub

    <Fact>
    Public Sub CheckAccount_BlankUserName_Alerts()
        Dim page As New Browser()
        ' The .x and .y pairs are what a browser sends when an image button is clicked, which is
        ' how the page sees the check request.
        page.Post("CheckPasswordButton1.x", "5", "CheckPasswordButton1.y", "5", "WindowsSyncUserID", "")

        Assert.Contains("alert('\u0027UserName\u0027 field is blank, so account validation cannot occur.')", page.Html)
    End Sub

    ''' <summary>
    ''' One message covers a wrong password, an unknown account and a name without a domain prefix,
    ''' so these cases are told apart only by the inputs.
    ''' </summary>
    Private Const NotFound As String = "Domain or Account not found, or UserName/Password do not match."

    ' CORP\svc(sync) is found only through the escaping of EscapeLdapFilterValue.
    <Theory>
    <InlineData("corp\alice", "Secret-Alice1", "checkpassword_ok.png", "UserName and Password matches")>
    <InlineData("CORP\svc(sync)", "Sync-Passw0rd", "checkpassword_ok.png", "UserName and Password matches")>
    <InlineData("corp\alice", "wrong", "checkpassword_error.png", NotFound)>
    <InlineData("corp\nobody", "Secret-Alice1", "checkpassword_error.png", NotFound)>
    <InlineData("alice", "Secret-Alice1", "checkpassword_error.png", NotFound)>
    Public Sub CheckAccount_ShowsWhetherTheAccountMatches(ByVal userName As String, ByVal password As String, ByVal image As String, ByVal status As String)
        Dim page As New Browser()
        page.Post("CheckPasswordButton1.x", "5", "CheckPasswordButton1.y", "5", "ADDomainLDAP", "DC=localhost", "WindowsSyncUserID", userName, "WindowsSyncPassword", password)

        ' The button's image file name is the success or error marker.
        Assert.Contains(image, page.Input("CheckPasswordButton1"))
        Assert.Contains("ShowVerifyStatus1('" & status & "');", page.Html)
    End Sub

    <Fact>
    Public Sub Next_BlankOrUnmatchedPasswords_AlertAndWriteNothing()
        Dim page As New Browser()
        ' A snapshot taken before any post, so the later comparison proves a rejected Next writes
        ' nothing to the config.
        Dim config As String = Host.WebConfig()

        page.Post("__EVENTTARGET", "NextButton", "EmergencyAccessPassword", "", "ConfirmPassword", "")
        Assert.Contains("alert('You must specify the Emergency Access login password.')", page.Html)
        page.Post("__EVENTTARGET", "NextButton", "EmergencyAccessPassword", "One-1", "ConfirmPassword", "Two-2")
        Assert.Contains("alert('The Emergency Access login passwords do not match.')", page.Html)

        ' COALESCE turns a missing Secret3 into "", so an unwritten share compares equal to "".
        Assert.Equal(config, Host.WebConfig())
        Assert.Equal({"System Settings", ""}, Host.Row("SELECT SetupStage, COALESCE(Secret3, '') FROM SystemSettings"))
    End Sub

    <Fact>
    Public Sub Next_ADMode_SavesTheSettingsAndSharesOutTheKeys()
        ' PortNumber is posted blank; the saved row shows it defaulted to 25.
        Dim page As Browser = NextWithPasswords(New Browser(), "ADDomainNetBIOS", "corp", "ADDomainLDAP", "DC=localhost", "WindowsSyncUserID", "corp\alice", "WindowsSyncPassword", "Secret-Alice1",
                                                "EmailServer", "mail.example.com", "PortNumber", "", "MB_SMTPAddress", "setup@example.com", "ProxyServer", "proxy:3128")

        Assert.Equal("/setup/createadminaccount.aspx", page.Location)
        ' Take(8) checks the plain columns; indices 8, 9 and 10 are Secret3, Secret4 and the
        ' encrypted EmergencyAccessPassword.
        Dim settings As String() = Host.Row("SELECT SetupStage, EmailServer, PortNumber, SMTPAddress, ProxyServer, PasswordstateURL, FIPSMode, FIPSCompliant, Secret3, Secret4, EmergencyAccessPassword FROM SystemSettings")
        Assert.Equal({"Create Admin Account", "mail.example.com", "25", "setup@example.com", "proxy:3128", "http://localhost:8080", "False", "False"}, settings.Take(8))
        ' Shares prefixed 1- go to the app settings and shares prefixed 2- to the database row.
        Assert.Matches("^1-[0-9a-f]+$", AppSetting("Secret1"))
        Assert.Matches("^1-[0-9a-f]+$", AppSetting("Secret2"))
        Assert.Matches("^2-[0-9a-f]+$", settings(8))
        Assert.Matches("^2-[0-9a-f]+$", settings(9))

        ' two of the three shares give back the key that encrypted the stored passwords
        Dim key As Byte() = HexBytes(SecretCombiner.Combine(AppSetting("Secret1") & vbLf & settings(8)).RecoveredTextString)
        ' 32 bytes means the combined share text was 64 hex characters.
        Assert.Equal(32, key.Length)
        Assert.Equal("Emergency-1", Host.Decrypt(settings(10), key))
        Dim account As String() = Host.Row("SELECT UserName, Password FROM PrivilegedAccounts WHERE PrivilegedAccountID = 1")
        Assert.Equal("corp\alice", account(0))
        Assert.Equal("Secret-Alice1", Host.Decrypt(account(1), key))

        ' Next also seeds these rows: the sync account as privileged account 1 with an ACL entry,
        ' a system-wide localhost ignore, the domain marked for authentication, a script and a
        ' five-seat trial license.
        Assert.Equal({"localhost", "True"}, Host.Row("SELECT URL, SystemWide FROM IgnoredURLs"))
        Assert.Equal({"1"}, Host.Row("SELECT PrivilegedAccountID FROM PrivilegedAccountACL"))
        Assert.Equal({"corp", "DC=localhost", "True"}, Host.Row("SELECT NetBIOSName, LDAPQuery, UsedForAuthentication FROM ADDomains"))
        Assert.Equal({"Test-HostConnection"}, Host.Row("SELECT ScriptName FROM PowerShellScripts"))
        Assert.Equal({"Client Access Licenses", "Passwordstate Trial", "5", "Not Applicable", "True"}, Host.Row("SELECT LicenseType, InstallationName, LicenseCount, ExpiryDate, TrialLicense FROM Licenses"))
    End Sub

    <Fact>
    Public Sub Next_FIPSMode_StoresTheKeysInHalves()
        ' In FIPS mode no share combining is used: each app setting half is concatenated with its
        ' database half as plain hex.
        NextWithPasswords(New Browser(), "FIPSMode", "True", "WindowsSyncUserID", "corp\alice", "WindowsSyncPassword", "Secret-Alice1")

        Dim shares As String() = Host.Row("SELECT Secret3, Secret4 FROM SystemSettings")
        Dim key As Byte() = HexBytes(AppSetting("Secret1") & shares(0))
        Assert.Equal(32, key.Length)
        ' The second joined pair decodes to 33 bytes, which is asserted without further use.
        Assert.Equal(33, HexBytes(AppSetting("Secret2") & shares(1)).Length)
        Assert.Equal("Secret-Alice1", Host.Decrypt(Host.Row("SELECT Password FROM PrivilegedAccounts")(0), key))
    End Sub

    <Fact>
    Public Sub Next_FormsMode_SavesNoDomainOrSyncAccount()
        Dim page As New Browser()
        ' The mode is switched on the same browser before Next, so the Forms choice is part of the
        ' posted form state.
        page.Post("AuthenticationMedthod", "Forms")
        NextWithPasswords(page)

        Assert.Equal("/setup/createadminaccount.aspx", page.Location)
        Assert.Null(Host.Row("SELECT * FROM ADDomains"))
        ' The sync account row still exists but holds no stored password.
        Assert.Equal({""}, Host.Row("SELECT COALESCE(Password, '') FROM PrivilegedAccounts"))
    End Sub

    <Theory>
    <InlineData("False")>
    <InlineData("True")>
    Public Sub NextAgain_RebuildsTheKeys_AndKeepsTheShares(ByVal fips As String)
        ' The first run's four secrets are captured, the host restarted and the stage put back so
        ' Next can run a second time.
        NextWithPasswords(New Browser(), "FIPSMode", fips)
        Dim secrets As String() = {AppSetting("Secret1"), AppSetting("Secret2")}.Concat(Host.Row("SELECT Secret3, Secret4 FROM SystemSettings")).ToArray()
        Host.Run("restart")
        Host.Row("UPDATE SystemSettings SET SetupStage = 'System Settings'")

        Dim page As Browser = NextWithPasswords(New Browser(), "FIPSMode", fips)

        Assert.Equal("/setup/createadminaccount.aspx", page.Location)
        ' Both runs must leave every secret identical, in both FIPS and non-FIPS modes.
        Assert.Equal(secrets, {AppSetting("Secret1"), AppSetting("Secret2")}.Concat(Host.Row("SELECT Secret3, Secret4 FROM SystemSettings")))
    End Sub

    Private Shared Function HexBytes(ByVal hex As String) As Byte()
        ' Integer division by 2 drops a trailing odd character; each two-character pair is parsed
        ' as base 16, so "0aff" gives {10, 255}, and a non-hex pair throws FormatException.
        Return Enumerable.Range(0, hex.Length \ 2).Select(Function(i) Convert.ToByte(hex.Substring(i * 2, 2), 16)).ToArray()
    End Function
End Class
