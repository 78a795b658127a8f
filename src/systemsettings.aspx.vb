' Runs the system-settings step of a first-time setup wizard. On the first load it checks the
' session's setup stage and pre-fills the emergency URL and domain fields. On Next it validates
' the emergency password, generates or recovers an encryption key and an HMAC key, saves the
' settings, and advances the wizard to the admin-account stage. Key material moves between the
' methods only through Session: GenerateNewEncryptionKeys leaves EncryptionKey and HMACKey there,
' the split methods turn them into Secret1–Secret4, and the update methods write Secret1/Secret2
' to web.config and Secret3/Secret4 to the SystemSettings table. In non-FIPS mode each key goes
' through a threshold secret-sharing library; in FIPS mode its hex string is cut in half, and the
' Test_ functions try that split-and-join round trip on a candidate key before it is kept.
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports Moserware.Security.Cryptography
Imports System.Web.UI
Imports System.IO
Imports System.Configuration
Imports System.Web
Imports System.Web.Configuration
Imports System.DirectoryServices
Imports System.Threading
Imports Passwordstate

Partial Public Class setup_systemsettings
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The wizard checks run only on the first GET; postbacks skip them and only preserve the typed
    ''' emergency passwords.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' These reads come before the stage check below, which tests Session("SetupStage").
            Setup.Read_SetupStage()
            Setup.Read_HighAvailabilityOption()

            litHead.Text = Environment.NewLine & Passwordstate.Common.ReturnCSSStyling()
            Setup.UpdateInstallLogFile("System Settings page starting to load.")

            ' Session.Timeout is in minutes, so 2880 keeps the session alive for 48 hours and the
            ' wizard state and key material held in Session survive a long pause between steps.
            Session.Timeout = 2880

            ' A visitor who reaches this page out of order is sent back to the stage router;
            ' Response.Redirect ends the response here, so the rest of the block does not run.
            If Session("SetupStage") <> "System Settings" Then
                Response.Redirect("/setup/setupstage.aspx")
            End If

            If HttpContext.Current.Request.IsSecureConnection Then
                URLLabel.Text = HttpUtility.HtmlEncode("https://" + HttpContext.Current.Request.ServerVariables("HTTP_HOST").ToString() + "/emergency")
            Else
                URLLabel.Text = HttpUtility.HtmlEncode("http://" + HttpContext.Current.Request.ServerVariables("HTTP_HOST").ToString() + "/emergency")
            End If

            ' LOGON_USER is empty when the web server has not authenticated the caller, which is
            ' taken here as forms-based authentication; any non-empty name means Windows
            ' authentication is in use.
            Dim AuthType As String = LCase(HttpContext.Current.Request.ServerVariables("LOGON_USER"))

            If AuthType = "" Then
                Session("FormsBasedAuthentication") = True
            Else
                Session("FormsBasedAuthentication") = False
            End If

            ' Pre-fills the domain fields; any failure is ignored inside the method.
            QueryADDomainNetBIOS()

            Setup.UpdateInstallLogFile("System Settings page finished loading.")

        Else
            ' Writes the posted text back into each rendered value attribute so both fields keep
            ' what was typed across postbacks such as the authentication-method toggle or the
            ' check-password button.
            EmergencyAccessPassword.Attributes.Add("value", EmergencyAccessPassword.Text)
            ConfirmPassword.Attributes.Add("value", ConfirmPassword.Text)
        End If
    End Sub

    ''' <summary>
    ''' Reads the default naming context from RootDSE, e.g. "DC=Example,DC=Com" becomes
    ''' "dc=example,dc=com", and uses the process's domain name for the NetBIOS box and as a
    ''' "domain\" prefix for the sync account. Any exception, e.g. on a server outside a domain, is
    ''' swallowed, so fields not yet assigned keep their markup values.
    ''' </summary>
    Public Sub QueryADDomainNetBIOS()
        Try
            Using entry As DirectoryEntry = New DirectoryEntry("LDAP://RootDSE")
                ADDomainLDAP.Text = entry.Properties("defaultNamingContext").Value.ToString().ToLower()
                ADDomainNetBIOS.Text = Environment.UserDomainName.ToLower()
                WindowsSyncUserID.Text = Environment.UserDomainName.ToLower() & "\"
            End Using
        Catch ex As Exception
            'swallow error
        End Try
    End Sub

    ''' <summary>
    ''' Does all the setup work for this page, in an order where each step reads what earlier steps
    ''' left in Session.
    ''' </summary>
    Protected Sub NextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextButton.Click
        ' Both checks stop before anything is logged, generated or written, so a rejected entry
        ' leaves no partial state.
        If EmergencyAccessPassword.Text = "" Then
            RadAjaxManager1.Alert("You must specify the Emergency Access login password.")
            Exit Sub
        ElseIf EmergencyAccessPassword.Text <> ConfirmPassword.Text Then
            RadAjaxManager1.Alert("The Emergency Access login passwords do not match.")
            Exit Sub
        End If

        Setup.UpdateInstallLogFile("Next button on System Settings page clicked.")

        Dim SessionTimeout, PasswordHistoryDays As Integer
        Dim ResetSessionTimeout, ResetEventLogDays, ResetPasswordHistoryDays, EventLogDays As String
        Dim CheckForUpgrade As Boolean
        Dim FIPSCompliant, ScreenResolutionDefault As String

        ' Fixed defaults for the initial settings row; this page collects none of them from the
        ' user.
        SessionTimeout = 10
        ResetSessionTimeout = "00"
        EventLogDays = "15"
        ScreenResolutionDefault = "A"
        PasswordHistoryDays = 4
        CheckForUpgrade = True
        ResetEventLogDays = "00"
        ResetPasswordHistoryDays = "30"
        Dim DefaultPasswordPolicy As String = "No Policy"

        HttpContext.Current.Session("LastActiveSessionTime") = DateTime.Now()
        Dim PasswordstateURL As String = ""

        ' Base URL with no path, built from the request scheme and host header, is passed on as
        ' the site's URL.
        If HttpContext.Current.Request.IsSecureConnection Then
            PasswordstateURL = "https://" + HttpContext.Current.Request.ServerVariables("HTTP_HOST")
        Else
            PasswordstateURL = "http://" + HttpContext.Current.Request.ServerVariables("HTTP_HOST")
        End If

        Dim PortNum As String = ""

        ' A blank SMTP port falls back to 25; any other text is passed on as typed.
        If PortNumber.Text = "" Then
            PortNum = "25"
        Else
            PortNum = PortNumber.Text
        End If

        Setup.UpdateInstallLogFile("Started generating encryption keys.")
        ' The dropdown's "True"/"False" string is converted to Boolean here. This must run before
        ' the split step further down, which reads the EncryptionKey and HMACKey this call leaves
        ' in Session.
        GenerateNewEncryptionKeys(FIPSMode.SelectedValue)
        Setup.UpdateInstallLogFile("Finished generating encryption keys.")

        HttpContext.Current.Session("FIPSMode") = FIPSMode.SelectedValue

        FIPSCompliant = ""
        ' FIPSCompliant is "True" only for the exact selected value "True"; anything else gives
        ' "False".
        If FIPSMode.SelectedValue = "True" Then
            FIPSCompliant = "True"
        Else
            FIPSCompliant = "False"
        End If

        ' ResetEventLogDays and ResetPasswordHistoryDays travel as one "days:days" string, here
        ' "00:30". CBool on UseMailboxtoSend needs a Boolean string as the selected value.
        Setup.Setup_UpdateSystemSettings(Thread.CurrentThread.CurrentCulture.ToString(), SessionTimeout, ScreenResolutionDefault, EmailServer.Text, PortNum, _
                                         MB_SMTPAddress.Text, CBool(UseMailboxtoSend.SelectedValue), UserName.Text, Password.Text, DomainName.Text, _
                                         PasswordHistoryDays, CheckForUpgrade, ResetEventLogDays + ":" + ResetPasswordHistoryDays, DefaultPasswordPolicy, ProxyServer.Text, ProxyUserName.Text, ProxyPassword.Text, EmergencyAccessPassword.Text, MailTLS.SelectedValue, PasswordstateURL, FIPSMode.SelectedValue, FIPSCompliant)

        Dim RemoteServer As String
        RemoteServer = ""
        RemoteServer = HttpContext.Current.Request.ServerVariables("HTTP_HOST")

        ' just grab the server name without the port number, if the port number is specified, ie. 'ServerName:8000
        If RemoteServer.Contains(":") Then
            ' LastIndexOf cuts at the final colon, e.g. "intranet:8080" gives "intranet".
            RemoteServer = RemoteServer.Substring(0, RemoteServer.LastIndexOf(":"))
        End If

        ' Records the host name with its port removed.
        Setup.AddIgnoredURL(RemoteServer, "0", "0", "True")

        'add ACL for Privileged Accounts that "Prevent Access by Administrators" is enabled on
        Setup.AddPrivilegedAccountACL_For_NotRequired()

        ' Only the "AD" choice stores the sync credentials and adds the domain; the privileged
        ' account ID is fixed at "1".
        If AuthenticationMedthod.SelectedValue = "AD" Then
            ' Update Privileged Account credentials for Synchronisation
            UpdatePrivilegedAccountCredentials("1", WindowsSyncUserID.Text, WindowsSyncPassword.Text)

            ' Add new AD Domain for future sync
            Setup.Setup_AddNewADDomain(ADDomainNetBIOS.Text, ADDomainLDAP.Text, True)
        End If

        ' import all PowerShell Scripts
        Setup.Setup_ImportAllPowerShellScripts()

        ' The split method must match the mode the keys were tested and later joined in: FIPS
        ' halves are rejoined by concatenation, non-FIPS shares by the combiner, so mixing modes
        ' would rebuild a different key.
        If Not CBool(FIPSMode.SelectedValue) Then
            Setup.UpdateInstallLogFile("Started joining split secrets.")
            SplitKeysIntoSecrets()
            Setup.UpdateInstallLogFile("Finished joining split secrets.")
        Else
            Setup.UpdateInstallLogFile("Started joining split secrets (FIPS).")
            SplitKeysIntoSecrets_FIPS()
            Setup.UpdateInstallLogFile("Finished joining split secrets (FIPS).")
        End If

        ' Writes Secret3/Secret4 to the database and then Secret1/Secret2 into web.config, both
        ' from the Session values filled by the split step above. On a later run
        ' GenerateNewEncryptionKeys finds Secret1 non-empty and rebuilds the keys from these two
        ' stores.
        UpdateKeysInSystemSettings()

        UpdateSecretsWebConfigFile()

        ' Registers a trial installation with 5 licences; the key string is chosen by the FIPS
        ' dropdown.
        Dim InstallationName, LicenseCount, LicenseKey As String
        InstallationName = "Passwordstate Trial"
        LicenseCount = "5"
        LicenseKey = ""

        If FIPSMode.SelectedValue = "False" Then
            LicenseKey = "22CD-9B1A-9BB5-6D95-DFF9-CC0F-AFEC-0C46-BDC6-D4AC-CBE9-57DC-5A2D-5529-49BD-6A3A-4C3D-4397-F8C3-7F28-CA2C-1332-F9CD-541F-6EDE-0F91-F9C4-134B-A3AA-8110-8CDB-8837"
        Else
            LicenseKey = "6E46-4E97-B354-690B-3004-306A-09C1-6451-B2E4-AE6B-49C3-3E58-9FD9-91D5-2C10-A997-DC0E-A1A7-69BB-B43C-D934-EE6F-F079-D4D3-5CE8-DD6C-452D-3EDB-13D6-69B4-E827-EA39"
        End If

        Setup.RegisterPasswordstate("Client Access Licenses", InstallationName, LicenseCount, "Not Applicable", LicenseKey, True)

        ' The stage is written before the redirect, so later loads of this page no longer pass the
        ' "System Settings" check in Page_Load.
        Setup.Write_SetupStage("Create Admin Account")

        HttpContext.Current.Response.Redirect("/setup/createadminaccount.aspx")
    End Sub

    ''' <summary>
    ''' New keys are generated only while web.config's Secret1 is empty; once it is filled, the
    ''' existing keys are rebuilt from the stored secrets, so running this step again does not
    ''' replace keys already in use. Each key gets up to 11 attempts (y = 0 to 10), a candidate is
    ''' kept only when its split-and-join round trip succeeds, and the loop exits on the first
    ''' success.
    ''' </summary>
    Public Shared Sub GenerateNewEncryptionKeys(ByVal FIPSMode As Boolean)
        Dim FoundEncryptionKey As String = ""

        Dim oConfig As System.Configuration.Configuration = WebConfigurationManager.OpenWebConfiguration("~")
        Dim oSection As AppSettingsSection = TryCast(oConfig.GetSection("appSettings"), System.Configuration.AppSettingsSection)
        ' Settings("Secret1") is Nothing when the key is absent from appSettings, so this line
        ' needs the entry to exist, even with an empty value.
        FoundEncryptionKey = oSection.Settings("Secret1").Value.ToString()

        If FoundEncryptionKey = "" Then
            'entering this block means the Encryption and HMAC keys have not been generated yet

            ' Generate Encryption Key
            For y As Integer = 0 To 10
                ' Held as Object because the Test_ functions take Object and cast it back to
                ' Byte().
                Dim EncKeyBytes As Object = Crypto.GenerateKey(31)

                If Not FIPSMode Then
                    If (Test_New_EncryptionKey(EncKeyBytes)) Then
                        HttpContext.Current.Session("EncryptionKey") = EncKeyBytes
                        Exit For
                    End If
                Else
                    If (Test_New_EncryptionKey_FIPS(EncKeyBytes)) Then
                        HttpContext.Current.Session("EncryptionKey") = EncKeyBytes
                        Exit For
                    End If
                End If
            Next

            ' HMAC key
            For y As Integer = 0 To 10
                ' Same retry scheme as the encryption key, with a different length argument; the
                ' accepted key goes to Session("HMACKey").
                Dim HMACKeyBytes As Object = Crypto.GenerateKey(32)

                If Not FIPSMode Then
                    If Test_New_HashKey(HMACKeyBytes) Then
                        HttpContext.Current.Session("HMACKey") = HMACKeyBytes
                        Exit For
                    End If
                Else
                    If Test_New_HashKey_FIPS(HMACKeyBytes) Then
                        HttpContext.Current.Session("HMACKey") = HMACKeyBytes
                        Exit For
                    End If
                End If
            Next
        Else
            ' re-join the split-secrets
            If Not FIPSMode Then
                ' The join methods read Secret3/Secret4 from the database and Secret1/Secret2 from
                ' web.config, and rebuild both keys into Session.
                JoinSplitSecrets()
            Else
                JoinSplitSecrets_FIPS()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills only empty Secret1 and Secret2 entries in web.config by plain text replacement. The
    ''' match must be exactly &lt;add key="Secret1" value="" /&gt;, so an entry with other spacing
    ''' or an existing value is left alone. The file is read again after the first write so the
    ''' second replacement works on the updated text rather than on the original.
    ''' </summary>
    Public Shared Sub UpdateSecretsWebConfigFile()
        Dim WebConfigContents, PathToWebConfig, SecretEntry, NewWebConfigContents, EmptySecretEntry As String
        NewWebConfigContents = ""
        PathToWebConfig = ""
        WebConfigContents = ""
        SecretEntry = ""
        EmptySecretEntry = ""

        PathToWebConfig = HttpContext.Current.Server.MapPath("/web.config")
        Dim sr As System.IO.StreamReader = System.IO.File.OpenText(PathToWebConfig)
        WebConfigContents = sr.ReadToEnd

        If WebConfigContents.IndexOf("<add key=""Secret1"" value="""" />") <> -1 Then
            EmptySecretEntry = "<add key=""Secret1"" value="""" />"
            SecretEntry = "<add key=""Secret1"" value=""" & HttpContext.Current.Session("Secret1") & """ />"
            NewWebConfigContents = WebConfigContents.Replace(EmptySecretEntry, SecretEntry)
            ' The reader is closed before WriteTextFile recreates the same file.
            sr.Close()

            WriteTextFile("/web.config", NewWebConfigContents)
        Else
            sr.Close()
        End If

        PathToWebConfig = HttpContext.Current.Server.MapPath("/web.config")
        sr = File.OpenText(PathToWebConfig)
        WebConfigContents = sr.ReadToEnd

        If WebConfigContents.IndexOf("<add key=""Secret2"" value="""" />") <> -1 Then
            EmptySecretEntry = "<add key=""Secret2"" value="""" />"
            SecretEntry = "<add key=""Secret2"" value=""" & HttpContext.Current.Session("Secret2") & """ />"
            NewWebConfigContents = WebConfigContents.Replace(EmptySecretEntry, SecretEntry)
            sr.Close()

            WriteTextFile("/web.config", NewWebConfigContents)
        Else
            sr.Close()
        End If
        sr.Dispose()
    End Sub

    ''' <summary>
    ''' File.CreateText truncates an existing file, so the caller must pass the whole new content;
    ''' the virtual path is mapped to disk here.
    ''' </summary>
    Public Shared Sub WriteTextFile(ByVal strFileNameAndPath As String, ByVal strContents As String)
        'Set up file information and open file for writing
        Dim strFilePath As String = HttpContext.Current.Server.MapPath(strFileNameAndPath)
        Dim midfile As StreamWriter
        midfile = File.CreateText(strFilePath)

        'Write to file
        midfile.Write(strContents)
        midfile.Flush()

        'Close file
        midfile.Close()
    End Sub

    ''' <summary>
    ''' The UPDATE has no WHERE clause, so every SystemSettings row gets the same Secret3 and
    ''' Secret4, and with no rows nothing is stored. OleDb binds parameters by position, so the
    ''' AddWithValue order must match the two ? markers.
    ''' </summary>
    Public Shared Sub UpdateKeysInSystemSettings()

        Dim connection As OleDbConnection
        Dim cmd As OleDbCommand
        Dim UpdateSQL As String = ""

        ' The SQL Server Native Client provider is prefixed to the configured connection string.
        connection = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)

        UpdateSQL = "UPDATE [SystemSettings] SET Secret3 = ?, Secret4 = ?"

        cmd = New OleDbCommand(UpdateSQL, connection)
        cmd.Parameters.AddWithValue("Secret3", HttpContext.Current.Session("Secret3"))
        cmd.Parameters.AddWithValue("Secret4", HttpContext.Current.Session("Secret4"))

        connection.Open()
        cmd.ExecuteNonQuery()
        connection.Close()

        cmd.Dispose()
        connection.Dispose()
    End Sub

    ''' <summary>
    ''' Takes the hex form of each key, asks the splitter for three shares with a threshold of two,
    ''' and keeps the first two: share 0 for web.config (Secret1/Secret2) and share 1 for the
    ''' database (Secret3/Secret4). Any two shares recover the key, so these two rebuild it in
    ''' JoinSplitSecrets; the third share is not stored by this method.
    ''' </summary>
    Public Shared Sub SplitKeysIntoSecrets()
        Dim intCount As Integer = 0

        '; Split the encryption key into 3 parts.. 2 of which are required to reconstruct the key.
        Dim SplitHexSecret As String = Crypto.ToHexString(CType(HttpContext.Current.Session("EncryptionKey"), Byte()))
        For Each combinedShare As Object In SecretSplitter.SplitMessage(SplitHexSecret, 2, 3)
            If intCount = 0 Then
                HttpContext.Current.Session("Secret1") = combinedShare ' Store in Session to write-out to web.config
            End If
            If intCount = 1 Then
                HttpContext.Current.Session("Secret3") = combinedShare ' Store to write-out into SystemSettings DB Table
            End If
            intCount = intCount + 1
        Next

        ' Split the HMAC Key into 3 parts.. 2 of which are required to reconstruct the key.
        SplitHexSecret = Crypto.ToHexString(CType(HttpContext.Current.Session("HMACKey"), Byte()))
        intCount = 0
        For Each combinedShare As Object In SecretSplitter.SplitMessage(SplitHexSecret, 2, 3)
            If intCount = 0 Then
                HttpContext.Current.Session("Secret2") = combinedShare ' Store in Session to write-out to web.config
            End If
            If intCount = 1 Then
                HttpContext.Current.Session("Secret4") = combinedShare ' Store to write-out into SystemSettings DB Table
            End If
            intCount = intCount + 1
        Next
    End Sub

    ''' <summary>
    ''' Skips the splitter and cuts each hex string in half, e.g. 64 characters give EncLength 32,
    ''' Secret1 = characters 0–31 and Secret3 = characters 32–63. JoinSplitSecrets_FIPS rebuilds the
    ''' key as Secret1 &amp; Secret3, in that order. With an odd length the second half is one
    ''' character longer.
    ''' </summary>
    Public Shared Sub SplitKeysIntoSecrets_FIPS()
        ' Split the encryption key into 2 parts.. both of which are required to reconstruct the key.
        Dim EncKeyHex As String = Crypto.ToHexString(CType(HttpContext.Current.Session("EncryptionKey"), Byte()))
        Dim EncLength As Integer = EncKeyHex.Length \ 2

        HttpContext.Current.Session("Secret1") = EncKeyHex.Substring(0, EncLength)
        HttpContext.Current.Session("Secret3") = EncKeyHex.Substring(EncLength)

        ' Split the HMAC Key into 2 parts.. both of which are required to reconstruct the key.
        Dim HMacKeyHex As String = Crypto.ToHexString(CType(HttpContext.Current.Session("HMACKey"), Byte()))
        Dim HMacLength As Integer = HMacKeyHex.Length \ 2

        HttpContext.Current.Session("Secret2") = HMacKeyHex.Substring(0, HMacLength)
        HttpContext.Current.Session("Secret4") = HMacKeyHex.Substring(HMacLength)
    End Sub

    ''' <summary>
    ''' Rebuilds both keys from the stored secrets: Secret3/Secret4 from the SystemSettings table
    ''' and Secret1/Secret2 from web.config. All four are copied into Session, so the later write
    ''' steps store them again unchanged.
    ''' </summary>
    Public Shared Sub JoinSplitSecrets()
        ' Setup the connection to the database
        Dim Connection As OleDbConnection = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
        Connection.Open()

        Dim CommandString, S3, S4 As String
        Dim DataReader As OleDbDataReader
        S3 = ""
        S4 = ""

        CommandString = "SELECT Secret3, Secret4 FROM [SystemSettings]"
        Dim Command As OleDbCommand = New OleDbCommand(CommandString, Connection)
        DataReader = Command.ExecuteReader()

        If DataReader.HasRows Then
            ' With several rows the last row read wins; with none, S3 and S4 stay empty.
            While DataReader.Read()

                S3 = DataReader.Item("Secret3").ToString()
                S4 = DataReader.Item("Secret4").ToString()

                HttpContext.Current.Session("Secret3") = S3
                HttpContext.Current.Session("Secret4") = S4
            End While
        End If

        DataReader.Dispose()
        Command.Dispose()
        Connection.Dispose()

        Dim oConfig As System.Configuration.Configuration = WebConfigurationManager.OpenWebConfiguration("~")
        Dim oSection As AppSettingsSection = TryCast(oConfig.GetSection("appSettings"), System.Configuration.AppSettingsSection)

        Dim S1 As String = oSection.Settings("Secret1").Value.ToString()
        Dim S2 As String = oSection.Settings("Secret2").Value.ToString()

        HttpContext.Current.Session("Secret1") = S1
        HttpContext.Current.Session("Secret2") = S2

        ' Join Encryption Key
        Dim sb As New StringBuilder()
        ' The combiner takes the shares as newline-separated text, one share per line, with the
        ' web.config share first and the database share second.
        sb.AppendLine(S1)
        sb.AppendLine(S3)
        Dim combined1 As CombinedSecret = SecretCombiner.Combine(sb.ToString())
        Dim recoveredEK As String = combined1.RecoveredTextString

        ' The key is set only when the recovered text has no control characters other than
        ' whitespace; otherwise Session("EncryptionKey") keeps its previous value and ToHexBytes
        ' is not called on that text.
        If Not recoveredEK.Any(Function(c As Char) Char.IsControl(c) AndAlso Not Char.IsWhiteSpace(c)) Then
            HttpContext.Current.Session("EncryptionKey") = Crypto.ToHexBytes(recoveredEK)
        End If

        ' Join HMAC Key
        Dim sb2 As New StringBuilder()
        sb2.AppendLine(S2)
        sb2.AppendLine(S4)
        Dim combined2 As CombinedSecret = SecretCombiner.Combine(sb2.ToString())
        Dim recoveredHK As String = combined2.RecoveredTextString

        If Not recoveredHK.Any(Function(c As Char) Char.IsControl(c) AndAlso Not Char.IsWhiteSpace(c)) Then
            HttpContext.Current.Session("HMACKey") = Crypto.ToHexBytes(recoveredHK)
        End If
    End Sub

    ''' <summary>
    ''' Does the same reads from the database and web.config as JoinSplitSecrets, then joins each
    ''' key by plain concatenation, web.config half first, matching the order in which
    ''' SplitKeysIntoSecrets_FIPS cut them.
    ''' </summary>
    Public Shared Sub JoinSplitSecrets_FIPS()
        ' Setup the connection to the database
        Dim Connection As OleDbConnection = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
        Connection.Open()

        Dim CommandString, S3, S4 As String
        Dim DataReader As OleDbDataReader
        S3 = ""
        S4 = ""

        CommandString = "SELECT Secret3, Secret4 FROM [SystemSettings]"
        Dim Command As OleDbCommand = New OleDbCommand(CommandString, Connection)
        DataReader = Command.ExecuteReader()

        If DataReader.HasRows Then
            While DataReader.Read()

                S3 = DataReader.Item("Secret3").ToString()
                S4 = DataReader.Item("Secret4").ToString()

                HttpContext.Current.Session("Secret3") = S3
                HttpContext.Current.Session("Secret4") = S4
            End While
        End If

        DataReader.Dispose()
        Command.Dispose()
        Connection.Dispose()

        Dim oConfig As System.Configuration.Configuration = WebConfigurationManager.OpenWebConfiguration("~")
        Dim oSection As AppSettingsSection = TryCast(oConfig.GetSection("appSettings"), System.Configuration.AppSettingsSection)

        Dim S1 As String = oSection.Settings("Secret1").Value.ToString()
        Dim S2 As String = oSection.Settings("Secret2").Value.ToString()
        HttpContext.Current.Session("Secret1") = S1
        HttpContext.Current.Session("Secret2") = S2

        ' Simply re-join the both parts of encryption key and HMAC key
        Dim recoveredEK As String = S1 & S3
        HttpContext.Current.Session("EncryptionKey") = Crypto.ToHexBytes(recoveredEK)

        Dim recoveredHK As String = S2 & S4
        HttpContext.Current.Session("HMACKey") = Crypto.ToHexBytes(recoveredHK)
    End Sub

    ''' <summary>
    ''' Checks a candidate key by a round trip: split it into shares, recombine the first two, and
    ''' convert the result back to bytes. Any exception on the way returns False, so
    ''' GenerateNewEncryptionKeys tries another key; success means only that nothing threw.
    ''' </summary>
    Public Shared Function Test_New_EncryptionKey(ByVal EncryptionKey As Object) As Boolean
        Dim intCount As Integer = 0
        Dim KeyIsUsable As Boolean = True
        Dim Encryption1, Encryption2 As String
        Encryption1 = ""
        Encryption2 = ""

        Try
            '; Split the encryption key into 3 parts.. 2 of which are required to reconstruct the key.
            Dim SplitHexSecret As String = Crypto.ToHexString(CType(EncryptionKey, Byte()))
            For Each combinedShare As Object In SecretSplitter.SplitMessage(SplitHexSecret, 2, 3)
                If intCount = 0 Then
                    Encryption1 = combinedShare
                End If
                If intCount = 1 Then
                    Encryption2 = combinedShare
                End If
                intCount = intCount + 1
            Next

            ' Now try to join the Encryption Key again to ensure we get the original key
            Dim sb As New StringBuilder()
            sb.AppendLine(Encryption1)
            sb.AppendLine(Encryption2)
            Dim combined1 As CombinedSecret = SecretCombiner.Combine(sb.ToString())
            Dim recoveredEK As String = combined1.RecoveredTextString

            ' The Session slot only holds the converted bytes and is removed at once.
            HttpContext.Current.Session("Test_EncryptionKey") = Crypto.ToHexBytes(recoveredEK)
            HttpContext.Current.Session.Remove("Test_EncryptionKey")
        Catch ex As Exception
            KeyIsUsable = False ' Must regenerate the encryption key
        End Try

        Return KeyIsUsable
    End Function

    ''' <summary>
    ''' Does the same check for FIPS mode: halve the hex string, concatenate the halves, and convert
    ''' them back; returns False only if one of these steps throws.
    ''' </summary>
    Public Shared Function Test_New_EncryptionKey_FIPS(ByVal EncryptionKey As Object) As Boolean
        Dim KeyIsUsable As Boolean = True
        Dim Encryption1, Encryption2 As String
        Encryption1 = ""
        Encryption2 = ""

        Try
            '; Split the encryption key into 2 parts.. both of which are required to reconstruct the key.
            Dim EncKeyHex As String = Crypto.ToHexString(CType(EncryptionKey, Byte()))
            Dim EncLength As Integer = EncKeyHex.Length \ 2

            Encryption1 = EncKeyHex.Substring(0, EncLength)
            Encryption2 = EncKeyHex.Substring(EncLength)

            ' Now try to join the Encryption Key again to ensure we get the original key
            Dim recoveredEK As String = Encryption1 & Encryption2
            HttpContext.Current.Session("Test_EncryptionKey") = Crypto.ToHexBytes(recoveredEK)
            HttpContext.Current.Session.Remove("Test_EncryptionKey")
        Catch ex As Exception
            KeyIsUsable = False ' Must regenerate the encryption key
        End Try

        Return KeyIsUsable
    End Function

    ''' <summary>
    ''' Runs the same round trip as Test_New_EncryptionKey on an HMAC candidate, using the same
    ''' temporary Session slot "Test_EncryptionKey".
    ''' </summary>
    Public Shared Function Test_New_HashKey(ByVal HashKey As Object) As Boolean
        Dim intCount As Integer = 0
        Dim KeyIsUsable As Boolean = True
        Dim HashKey1, HashKey2 As String
        HashKey1 = ""
        HashKey2 = ""

        Try
            '; Split the HMACKey into 3 parts.. 2 of which are required to reconstruct the key.
            Dim SplitHexSecret As String = Crypto.ToHexString(CType(HashKey, Byte()))
            For Each combinedShare As Object In SecretSplitter.SplitMessage(SplitHexSecret, 2, 3)
                If intCount = 0 Then
                    HashKey1 = combinedShare
                End If
                If intCount = 1 Then
                    HashKey2 = combinedShare
                End If
                intCount = intCount + 1
            Next

            ' Now try to join the HMacKey again to ensure we get the original key
            Dim sb As New StringBuilder()
            sb.AppendLine(HashKey1)
            sb.AppendLine(HashKey2)
            Dim combined1 As CombinedSecret = SecretCombiner.Combine(sb.ToString())
            Dim recoveredHK As String = combined1.RecoveredTextString

            HttpContext.Current.Session("Test_EncryptionKey") = Crypto.ToHexBytes(recoveredHK)
            HttpContext.Current.Session.Remove("Test_EncryptionKey")
        Catch ex As Exception
            KeyIsUsable = False ' Must regenerate the key
        End Try

        Return KeyIsUsable
    End Function

    ''' <summary>
    ''' Runs the FIPS round trip for an HMAC candidate: halve, join, convert back, and return False
    ''' on any exception.
    ''' </summary>
    Public Shared Function Test_New_HashKey_FIPS(ByVal HashKey As Object) As Boolean
        Dim KeyIsUsable As Boolean = True
        Dim HashKey1, HashKey2 As String
        HashKey1 = ""
        HashKey2 = ""

        Try
            '; Split the HMAC Key into 2 parts.. both of which are required to reconstruct the key.
            Dim HMacKeyHex As String = Crypto.ToHexString(CType(HashKey, Byte()))
            Dim HMacLength As Integer = HMacKeyHex.Length \ 2

            HashKey1 = HMacKeyHex.Substring(0, HMacLength)
            HashKey2 = HMacKeyHex.Substring(HMacLength)

            ' Now try to join the HMacKey again to ensure we get the original key
            Dim recoveredHK As String = HashKey1 & HashKey2
            HttpContext.Current.Session("Test_EncryptionKey") = Crypto.ToHexBytes(recoveredHK)
            HttpContext.Current.Session.Remove("Test_EncryptionKey")
        Catch ex As Exception
            KeyIsUsable = False ' Must regenerate the key
        End Try

        Return KeyIsUsable
    End Function

    ''' <summary>
    ''' Stores the sync account name, and its password passed through Crypto.AES_Encrypt, on the
    ''' given privileged account row; the Next handler calls it with ID "1". The parameters are
    ''' added in the order of the three ? markers because OleDb binds by position.
    ''' </summary>
    Public Shared Sub UpdatePrivilegedAccountCredentials(ByVal PrivilegedAccountID As String, ByVal UserName As String, ByVal Password As String)

        Dim strSQL As String = ""

        ' Create new connection and command object
        Using objConnection As New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
            strSQL = "UPDATE [PrivilegedAccounts] SET UserName = ?, Password = ? "
            strSQL = strSQL & "WHERE (PrivilegedAccountID = ?)"
            Dim objCommand As New OleDbCommand(strSQL, objConnection)

            objCommand.Parameters.AddWithValue("UserName", UserName)
            objCommand.Parameters.AddWithValue("Password", Crypto.AES_Encrypt(Password))
            objCommand.Parameters.AddWithValue("PrivilegedAccountID", PrivilegedAccountID)

            objConnection.Open()
            objCommand.ExecuteNonQuery()
            objConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Checks the typed sync credentials against the directory, then swaps the button image and
    ''' registers a status script for the result. The text before the first backslash is taken as
    ''' the NetBIOS prefix.
    ''' </summary>
    Protected Sub CheckPasswordButton1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles CheckPasswordButton1.Click
        ' First check that all required fields are completed
        Dim strUserNetBIOSPrefix As String = ""
        Dim strUserNetBIOSPrefixArray() As String = WindowsSyncUserID.Text.Split("\"c)
        strUserNetBIOSPrefix = strUserNetBIOSPrefixArray(0)

        Dim strOkMessage, strErrorMessage As String

        ' Splitting an empty string still yields one element, so the prefix lookup above does not
        ' throw before this check.
        If WindowsSyncUserID.Text = "" Then
            RadAjaxManager1.Alert("'UserName' field is blank, so account validation cannot occur.")
            CheckPasswordButton1.ImageUrl = "~/images/checkpassword.png"
            Exit Sub
        End If

        If AuthenticateAccount1(strUserNetBIOSPrefix) Then
            CheckPasswordButton1.ImageUrl = "~/images/checkpassword_ok.png"

            ' Show status message to user
            strOkMessage = "ShowVerifyStatus1('UserName and Password matches');"
            ' Both branches use the script key "ShowMessage"; only one of them runs per request.
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ShowMessage", strOkMessage, True)
        Else
            CheckPasswordButton1.ImageUrl = "~/images/checkpassword_error.png"

            ' Show error message to user
            strErrorMessage = "ShowVerifyStatus1('Domain or Account not found, or UserName/Password do not match.');"
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "ShowMessage", strErrorMessage, True)
        End If
    End Sub

    Public Function AuthenticateAccount1(ByVal ADDomainNetBIOS As String) As Boolean

        Dim ADDomainFQDN As String = ""
        Dim strLoginInfo() As String
        Dim SamAccountName As String
        Dim UserFound As Boolean = False

        Try
            strLoginInfo = WindowsSyncUserID.Text.Split("\"c)
            SamAccountName = strLoginInfo(1)
            ADDomainFQDN = Passwordstate.ActiveDirectory.GetDomainFQDN(LCase(ADDomainLDAP.Text))

            Dim LDAPUserName As String = LCase(WindowsSyncUserID.Text)

            ' LDAP:// authentication
            Dim objDomain As New DirectoryEntry("LDAP://" & ADDomainFQDN, LDAPUserName, WindowsSyncPassword.Text, _
                                           AuthenticationTypes.Secure)

            Using objDomain
                Dim objSearcher As New DirectorySearcher(objDomain)
                ' The account name is escaped so characters such as * or ( cannot change the
                ' filter's meaning.
                objSearcher.Filter = ("(SAMAccountName=" + EscapeLdapFilterValue(SamAccountName) + ")")
                objSearcher.PropertiesToLoad.Add("cn")
                Dim objResults As SearchResult = objSearcher.FindOne()

                If objResults Is Nothing Then
                    UserFound = False
                Else
                    UserFound = True
                End If

                objResults = Nothing
                objSearcher.Dispose()
                objSearcher = Nothing
            End Using

        Catch
            UserFound = False
        End Try

        Return UserFound
    End Function

    ''' <summary>
    ''' Escapes filter metacharacters as a backslash plus two hex digits, e.g. "a*b(c)" becomes
    ''' "a\2ab\28c\29", and Nothing becomes an empty string. Each input character is handled once in
    ''' a single pass, so the backslashes it adds are never escaped again.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Dim sb As New StringBuilder()
        For Each ch As Char In value
            Select Case ch
                Case "\"c : sb.Append("\5c")
                Case "*"c : sb.Append("\2a")
                Case "("c : sb.Append("\28")
                Case ")"c : sb.Append("\29")
                Case ChrW(0) : sb.Append("\00")
                Case Else : sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Enables the domain fields and the check button only for "AD"; any other choice disables them
    ''' and moves focus to the emergency password, the next required field.
    ''' </summary>
    Private Sub AuthenticationMedthod_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AuthenticationMedthod.SelectedIndexChanged

        If AuthenticationMedthod.SelectedValue = "AD" Then
            ADDomainNetBIOS.Enabled = True
            ADDomainLDAP.Enabled = True
            WindowsSyncUserID.Enabled = True
            WindowsSyncPassword.Enabled = True
            CheckPasswordButton1.Visible = True
            WindowsSyncUserID.Focus()
        Else
            ADDomainNetBIOS.Enabled = False
            ADDomainLDAP.Enabled = False
            WindowsSyncUserID.Enabled = False
            WindowsSyncPassword.Enabled = False
            CheckPasswordButton1.Visible = False
            EmergencyAccessPassword.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Mono's System.Web has no Control.ValidateRequestMode, which the generated class sets to
    ''' Disabled; web.config turns request validation off for the page instead.
    ''' </summary>
    Public Shadows Property ValidateRequestMode As ValidateRequestMode

End Class
