-- The tables and columns that the System Settings step reads and writes, seeded as the earlier
-- setup steps leave them: one SystemSettings row at the "System Settings" stage, and privileged
-- account 1 for the directory synchronisation.
CREATE TABLE SystemSettings (
    SetupStage VARCHAR(50), HighAvailabilityOption VARCHAR(50),
    Culture VARCHAR(20), SessionTimeout INT, ScreenResolutionDefault VARCHAR(10),
    EmailServer VARCHAR(100), PortNumber VARCHAR(10), SMTPAddress VARCHAR(100), UseMailboxToSend BOOLEAN,
    MailUserName VARCHAR(50), MailPassword TEXT, MailDomainName VARCHAR(50),
    PasswordHistoryDays INT, CheckForUpgrade BOOLEAN, ResetDays VARCHAR(10), DefaultPasswordPolicy VARCHAR(50),
    ProxyServer VARCHAR(100), ProxyUserName VARCHAR(100), ProxyPassword TEXT, EmergencyAccessPassword TEXT,
    MailTLS VARCHAR(10), PasswordstateURL VARCHAR(255), FIPSMode VARCHAR(10), FIPSCompliant VARCHAR(10),
    Secret3 TEXT, Secret4 TEXT
);
CREATE TABLE PrivilegedAccounts (
    PrivilegedAccountID INT PRIMARY KEY, Description VARCHAR(100), UserName VARCHAR(100), Password TEXT,
    PreventAccessByAdministrators BOOLEAN
);
CREATE TABLE PrivilegedAccountACL (ACLID INT AUTO_INCREMENT PRIMARY KEY, PrivilegedAccountID INT);
CREATE TABLE IgnoredURLs (IgnoredURLID INT AUTO_INCREMENT PRIMARY KEY, URL VARCHAR(255), UserID VARCHAR(10), SiteID VARCHAR(10), SystemWide VARCHAR(10));
CREATE TABLE ADDomains (ADDomainID INT AUTO_INCREMENT PRIMARY KEY, NetBIOSName VARCHAR(100), LDAPQuery VARCHAR(255), UsedForAuthentication BOOLEAN);
CREATE TABLE PowerShellScripts (ScriptID INT AUTO_INCREMENT PRIMARY KEY, ScriptName VARCHAR(100), Script TEXT);
CREATE TABLE Licenses (
    LicenseID INT AUTO_INCREMENT PRIMARY KEY, LicenseType VARCHAR(50), InstallationName VARCHAR(100), LicenseCount VARCHAR(10),
    ExpiryDate VARCHAR(50), LicenseKey VARCHAR(255), TrialLicense BOOLEAN
);

INSERT INTO SystemSettings (SetupStage, HighAvailabilityOption) VALUES ('System Settings', 'None');
INSERT INTO PrivilegedAccounts (PrivilegedAccountID, Description, PreventAccessByAdministrators) VALUES (1, 'Active Directory synchronisation account', 1);
