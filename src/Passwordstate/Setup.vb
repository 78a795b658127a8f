Namespace Passwordstate

    ''' <summary>
    ''' The database and file work of the setup steps. Every statement binds its values to ?
    ''' placeholders.
    ''' </summary>
    Public Class Setup

        Private Shared Function NewConnection() As OleDbConnection
            ' The provider is prepended, as on the page, so the configured string names none.
            Return New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
        End Function

        ''' <summary>
        ''' Runs one statement on its own connection. The Using block closes that connection even
        ''' when the statement throws, and the exception still reaches the caller. OleDb binds ?
        ''' placeholders by position, so the order of Values must follow the order of the ? marks.
        ''' With no values, the statement runs as written.
        ''' </summary>
        Private Shared Sub ExecuteSQL(ByVal strSQL As String, ByVal ParamArray Values() As Object)
            Using objConnection As OleDbConnection = NewConnection()
                Dim objCommand As New OleDbCommand(strSQL, objConnection)
                For i As Integer = 0 To Values.Length - 1
                    ' The names Value0, Value1 and so on only label the parameters; position
                    ' decides which ? each one fills.
                    objCommand.Parameters.AddWithValue("Value" & i, Values(i))
                Next
                objConnection.Open()
                objCommand.ExecuteNonQuery()
            End Using
        End Sub

        ' Reads one column of the SystemSettings row into the Session value of the same name.
        Private Shared Sub ReadSystemSetting(ByVal ColumnName As String)
            Using objConnection As OleDbConnection = NewConnection()
                objConnection.Open()
                ' The column name goes into the SQL text as it is, not as a parameter, so it must
                ' be a column of SystemSettings. Both callers pass a literal name.
                Dim objCommand As New OleDbCommand("SELECT " & ColumnName & " FROM [SystemSettings]", objConnection)
                Using DataReader As OleDbDataReader = objCommand.ExecuteReader()
                    ' Every row read overwrites the same Session key, so with several rows the
                    ' last one wins, and with no rows the Session value is left as it was. A
                    ' database NULL is stored as an empty string.
                    While DataReader.Read()
                        HttpContext.Current.Session(ColumnName) = DataReader.Item(ColumnName).ToString()
                    End While
                End Using
            End Using
        End Sub

        Public Shared Sub Read_SetupStage()
            ReadSystemSetting("SetupStage")
        End Sub

        Public Shared Sub Write_SetupStage(ByVal SetupStage As String)
            ' There is no WHERE clause, so every SystemSettings row is updated; this matches
            ' ReadSystemSetting, which reads the table as one row. The Session copy is set only
            ' after the update succeeds, so a failed update leaves both unchanged.
            ExecuteSQL("UPDATE [SystemSettings] SET SetupStage = ?", SetupStage)
            HttpContext.Current.Session("SetupStage") = SetupStage
        End Sub

        Public Shared Sub Read_HighAvailabilityOption()
            ReadSystemSetting("HighAvailabilityOption")
        End Sub

        ''' <summary>
        ''' Appends a timestamped line to App_Data/InstallLog.txt.
        ''' </summary>
        Public Shared Sub UpdateInstallLogFile(ByVal LogText As String)
            ' The timestamp is local time on a 24-hour clock. AppendAllText creates the file if it
            ' is missing, but the App_Data folder must already exist.
            File.AppendAllText(HttpContext.Current.Server.MapPath("~/App_Data/InstallLog.txt"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & LogText & Environment.NewLine)
        End Sub

        ''' <summary>
        ''' Password values are stored through Crypto.AES_Encrypt.
        ''' </summary>
        Public Shared Sub Setup_UpdateSystemSettings(ByVal Culture As String, ByVal SessionTimeout As Integer, ByVal ScreenResolutionDefault As String, ByVal EmailServer As String, ByVal PortNumber As String, _
                                                     ByVal SMTPAddress As String, ByVal UseMailboxToSend As Boolean, ByVal MailUserName As String, ByVal MailPassword As String, ByVal MailDomainName As String, _
                                                     ByVal PasswordHistoryDays As Integer, ByVal CheckForUpgrade As Boolean, ByVal ResetDays As String, ByVal DefaultPasswordPolicy As String, ByVal ProxyServer As String, ByVal ProxyUserName As String, ByVal ProxyPassword As String, ByVal EmergencyAccessPassword As String, ByVal MailTLS As String, ByVal PasswordstateURL As String, ByVal FIPSMode As String, ByVal FIPSCompliant As String)
            ' There are 22 placeholders and 22 values, in the same order. The three password
            ' columns go through AES_Encrypt, so Session("EncryptionKey") must hold a valid AES
            ' key before this runs. An empty password still becomes a 44-character value (IV plus
            ' one padding block), and a Nothing password makes the encryption throw before
            ' anything is written.
            ExecuteSQL("UPDATE [SystemSettings] SET Culture = ?, SessionTimeout = ?, ScreenResolutionDefault = ?, EmailServer = ?, PortNumber = ?, SMTPAddress = ?, UseMailboxToSend = ?, " & _
                       "MailUserName = ?, MailPassword = ?, MailDomainName = ?, PasswordHistoryDays = ?, CheckForUpgrade = ?, ResetDays = ?, DefaultPasswordPolicy = ?, ProxyServer = ?, " & _
                       "ProxyUserName = ?, ProxyPassword = ?, EmergencyAccessPassword = ?, MailTLS = ?, PasswordstateURL = ?, FIPSMode = ?, FIPSCompliant = ?",
                       Culture, SessionTimeout, ScreenResolutionDefault, EmailServer, PortNumber, SMTPAddress, UseMailboxToSend, _
                       MailUserName, Crypto.AES_Encrypt(MailPassword), MailDomainName, PasswordHistoryDays, CheckForUpgrade, ResetDays, DefaultPasswordPolicy, ProxyServer, _
                       ProxyUserName, Crypto.AES_Encrypt(ProxyPassword), Crypto.AES_Encrypt(EmergencyAccessPassword), MailTLS, PasswordstateURL, FIPSMode, FIPSCompliant)
        End Sub

        Public Shared Sub AddIgnoredURL(ByVal URL As String, ByVal UserID As String, ByVal SiteID As String, ByVal SystemWide As String)
            ' Each call inserts a new row; a URL that is already listed is added again.
            ExecuteSQL("INSERT INTO [IgnoredURLs] (URL, UserID, SiteID, SystemWide) VALUES (?, ?, ?, ?)", URL, UserID, SiteID, SystemWide)
        End Sub

        ''' <summary>
        ''' Gives each privileged account with "Prevent Access by Administrators" enabled an ACL
        ''' entry, where it has none yet.
        ''' </summary>
        Public Shared Sub AddPrivilegedAccountACL_For_NotRequired()
            ' The NOT IN test makes this repeatable: on a second run every qualifying account
            ' already has an entry, so nothing is inserted. Only PrivilegedAccountID is written,
            ' so the other ACL columns take their defaults.
            ExecuteSQL("INSERT INTO [PrivilegedAccountACL] (PrivilegedAccountID) SELECT PrivilegedAccountID FROM [PrivilegedAccounts] " & _
                       "WHERE PreventAccessByAdministrators = 1 AND PrivilegedAccountID NOT IN (SELECT PrivilegedAccountID FROM [PrivilegedAccountACL])")
        End Sub

        Public Shared Sub Setup_AddNewADDomain(ByVal NetBIOSName As String, ByVal LDAPQuery As String, ByVal UsedForAuthentication As Boolean)
            ' There is no check for an existing domain of the same name; each call adds a row.
            ExecuteSQL("INSERT INTO [ADDomains] (NetBIOSName, LDAPQuery, UsedForAuthentication) VALUES (?, ?, ?)", NetBIOSName, LDAPQuery, UsedForAuthentication)
        End Sub

        ''' <summary>
        ''' Stores every .ps1 file of App_Data/PowerShellScripts, named by its file name.
        ''' </summary>
        Public Shared Sub Setup_ImportAllPowerShellScripts()
            ' Searches only the folder itself, not its subfolders, and throws if the folder is
            ' missing. Each script is inserted on its own connection, so a failure part way
            ' through leaves the earlier scripts stored. A file named Backup.ps1 is stored under
            ' the ScriptName Backup.
            For Each ScriptFile As String In Directory.GetFiles(HttpContext.Current.Server.MapPath("~/App_Data/PowerShellScripts"), "*.ps1")
                ExecuteSQL("INSERT INTO [PowerShellScripts] (ScriptName, Script) VALUES (?, ?)", Path.GetFileNameWithoutExtension(ScriptFile), File.ReadAllText(ScriptFile))
            Next
        End Sub

        ''' <summary>
        ''' Stores the registration as given.
        ''' </summary>
        Public Shared Sub RegisterPasswordstate(ByVal LicenseType As String, ByVal InstallationName As String, ByVal LicenseCount As String, ByVal ExpiryDate As String, ByVal LicenseKey As String, ByVal TrialLicense As Boolean)
            ' All values are stored exactly as the caller gives them, with no check of the key or
            ' the date here; each call adds a row.
            ExecuteSQL("INSERT INTO [Licenses] (LicenseType, InstallationName, LicenseCount, ExpiryDate, LicenseKey, TrialLicense) VALUES (?, ?, ?, ?, ?, ?)",
                       LicenseType, InstallationName, LicenseCount, ExpiryDate, LicenseKey, TrialLicense)
        End Sub

    End Class

End Namespace
