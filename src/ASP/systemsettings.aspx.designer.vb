Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
Public Class setup_systemsettings_aspx
    Inherits Global.setup_systemsettings
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/setup/systemsettings.aspx"
        If Not setup_systemsettings_aspx.__initialized Then
            setup_systemsettings_aspx.__stringResource = Me.ReadStringResource()
            Dim dependencies(1) As String
            dependencies(0) = "~/setup/systemsettings.aspx"
            dependencies(1) = "~/setup/systemsettings.aspx.vb"
            setup_systemsettings_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            setup_systemsettings_aspx.__initialized = True
        End If
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As HtmlLink
        Dim __ctrl As HtmlLink = New HtmlLink()
        __ctrl.Href = "~/App_Themes/stylesheet-8000.css"
        CType(__ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlTitle
        Dim __ctrl As HtmlTitle = New HtmlTitle()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl("Passwordstate"))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllitHead() As Literal
        Dim __ctrl As Literal = New Literal()
        Me.litHead = __ctrl
        __ctrl.ID = "litHead"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlHead1() As HtmlHead
        Dim __ctrl As HtmlHead = New HtmlHead("head")
        Me.Head1 = __ctrl
        __ctrl.ID = "Head1"
        Dim __ctrl1 As HtmlLink = Me.__BuildControl__control2()
        Dim __ctrl2 As HtmlTitle
        Dim __ctrl3 As Literal
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script src=""/App_JScript/jquery-1.9.1.min.js"" type=""text/javascript""></script>" & vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/cs_library-8000.min.js""></script>" & vbCrLf & "   "))
        __ctrl2 = Me.__BuildControl__control3()
        __parser.AddParsedSubObject(__ctrl2)
        __ctrl3 = Me.__BuildControllitHead()
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 4529, True))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlRadScriptManager1() As Telerik.Web.UI.RadScriptManager
        Dim __ctrl As Telerik.Web.UI.RadScriptManager = New Telerik.Web.UI.RadScriptManager()
        Me.RadScriptManager1 = __ctrl
        __ctrl.ID = "RadScriptManager1"
        __ctrl.AsyncPostBackTimeout = 3600
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As Telerik.Web.UI.AjaxUpdatedControl
        Dim __ctrl As Telerik.Web.UI.AjaxUpdatedControl = New Telerik.Web.UI.AjaxUpdatedControl()
        __ctrl.ControlID = "CheckPasswordButton1"
        __ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control6(ByVal __ctrl As Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim __ctrl1 As Telerik.Web.UI.AjaxUpdatedControl = Me.__BuildControl__control7()
        __ctrl.Add(__ctrl1)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As Telerik.Web.UI.AjaxSetting
        Dim __ctrl As Telerik.Web.UI.AjaxSetting = New Telerik.Web.UI.AjaxSetting()
        __ctrl.AjaxControlID = "CheckPasswordButton1"
        Me.__BuildControl__control6(__ctrl.UpdatedControls)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As Telerik.Web.UI.AjaxUpdatedControl
        Dim __ctrl As Telerik.Web.UI.AjaxUpdatedControl = New Telerik.Web.UI.AjaxUpdatedControl()
        __ctrl.ControlID = "CheckPasswordButton2"
        __ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control9(ByVal __ctrl As Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim __ctrl1 As Telerik.Web.UI.AjaxUpdatedControl = Me.__BuildControl__control10()
        __ctrl.Add(__ctrl1)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As Telerik.Web.UI.AjaxSetting
        Dim __ctrl As Telerik.Web.UI.AjaxSetting = New Telerik.Web.UI.AjaxSetting()
        __ctrl.AjaxControlID = "CheckPasswordButton2"
        Me.__BuildControl__control9(__ctrl.UpdatedControls)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As Telerik.Web.UI.AjaxUpdatedControl
        Dim __ctrl As Telerik.Web.UI.AjaxUpdatedControl = New Telerik.Web.UI.AjaxUpdatedControl()
        __ctrl.ControlID = "AuthenticationMedthod"
        __ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As Telerik.Web.UI.AjaxUpdatedControl
        Dim __ctrl As Telerik.Web.UI.AjaxUpdatedControl = New Telerik.Web.UI.AjaxUpdatedControl()
        __ctrl.ControlID = "ADDomainNetBIOS"
        __ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As Telerik.Web.UI.AjaxUpdatedControl
        Dim __ctrl As Telerik.Web.UI.AjaxUpdatedControl = New Telerik.Web.UI.AjaxUpdatedControl()
        __ctrl.ControlID = "ADDomainLDAP"
        __ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As Telerik.Web.UI.AjaxUpdatedControl
        Dim __ctrl As Telerik.Web.UI.AjaxUpdatedControl = New Telerik.Web.UI.AjaxUpdatedControl()
        __ctrl.ControlID = "WindowsSyncUserID"
        __ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As Telerik.Web.UI.AjaxUpdatedControl
        Dim __ctrl As Telerik.Web.UI.AjaxUpdatedControl = New Telerik.Web.UI.AjaxUpdatedControl()
        __ctrl.ControlID = "WindowsSyncPassword"
        __ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As Telerik.Web.UI.AjaxUpdatedControl
        Dim __ctrl As Telerik.Web.UI.AjaxUpdatedControl = New Telerik.Web.UI.AjaxUpdatedControl()
        __ctrl.ControlID = "CheckPasswordButton1"
        __ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control12(ByVal __ctrl As Telerik.Web.UI.AjaxUpdatedControlsCollection)
        Dim __ctrl1 As Telerik.Web.UI.AjaxUpdatedControl = Me.__BuildControl__control13()
        __ctrl.Add(__ctrl1)
        Dim __ctrl2 As Telerik.Web.UI.AjaxUpdatedControl = Me.__BuildControl__control14()
        __ctrl.Add(__ctrl2)
        Dim __ctrl3 As Telerik.Web.UI.AjaxUpdatedControl = Me.__BuildControl__control15()
        __ctrl.Add(__ctrl3)
        Dim __ctrl4 As Telerik.Web.UI.AjaxUpdatedControl = Me.__BuildControl__control16()
        __ctrl.Add(__ctrl4)
        Dim __ctrl5 As Telerik.Web.UI.AjaxUpdatedControl = Me.__BuildControl__control17()
        __ctrl.Add(__ctrl5)
        Dim __ctrl6 As Telerik.Web.UI.AjaxUpdatedControl = Me.__BuildControl__control18()
        __ctrl.Add(__ctrl6)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As Telerik.Web.UI.AjaxSetting
        Dim __ctrl As Telerik.Web.UI.AjaxSetting = New Telerik.Web.UI.AjaxSetting()
        __ctrl.AjaxControlID = "AuthenticationMedthod"
        Me.__BuildControl__control12(__ctrl.UpdatedControls)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control4(ByVal __ctrl As Telerik.Web.UI.AjaxSettingsCollection)
        Dim __ctrl1 As Telerik.Web.UI.AjaxSetting = Me.__BuildControl__control5()
        __ctrl.Add(__ctrl1)
        Dim __ctrl2 As Telerik.Web.UI.AjaxSetting = Me.__BuildControl__control8()
        __ctrl.Add(__ctrl2)
        Dim __ctrl3 As Telerik.Web.UI.AjaxSetting = Me.__BuildControl__control11()
        __ctrl.Add(__ctrl3)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlRadAjaxManager1() As Telerik.Web.UI.RadAjaxManager
        Dim __ctrl As Telerik.Web.UI.RadAjaxManager = New Telerik.Web.UI.RadAjaxManager()
        Me.RadAjaxManager1 = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "RadAjaxManager1"
        CType(__ctrl, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
        Me.__BuildControl__control4(__ctrl.AjaxSettings)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlImage1() As Image
        Dim __ctrl As Image = New Image()
        Me.Image1 = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "Image1"
        __ctrl.ImageUrl = "~/images/black-system-settings-16.png"
        __ctrl.ImageAlign = ImageAlign.Baseline
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As Telerik.Web.UI.RadTab
        Dim __ctrl As Telerik.Web.UI.RadTab = New Telerik.Web.UI.RadTab()
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.Text = "System Settings"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control19(ByVal __ctrl As Telerik.Web.UI.RadTabCollection)
        Dim __ctrl1 As Telerik.Web.UI.RadTab = Me.__BuildControl__control20()
        __ctrl.Add(__ctrl1)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlRadTabStrip1() As Telerik.Web.UI.RadTabStrip
        Dim __ctrl As Telerik.Web.UI.RadTabStrip = New Telerik.Web.UI.RadTabStrip()
        Me.RadTabStrip1 = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "RadTabStrip1"
        __ctrl.Orientation = Telerik.Web.UI.TabStripOrientation.HorizontalTop
        __ctrl.SelectedIndex = 0
        __ctrl.MultiPageID = "RadMultiPage1"
        __ctrl.Skin = "Metro"
        __ctrl.CausesValidation = False
        __ctrl.Width = New Unit(1002.0R, UnitType.Pixel)
        Me.__BuildControl__control19(__ctrl.Tabs)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As ListItem
        Dim __ctrl As ListItem = New ListItem()
        __ctrl.Value = "AD"
        __ctrl.Selected = True
        __ctrl.Text = "Active Directory Integrated"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As ListItem
        Dim __ctrl As ListItem = New ListItem()
        __ctrl.Value = "Forms"
        __ctrl.Text = "Forms Based Authentication"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control21(ByVal __ctrl As ListItemCollection)
        Dim __ctrl1 As ListItem = Me.__BuildControl__control22()
        __ctrl.Add(__ctrl1)
        Dim __ctrl2 As ListItem = Me.__BuildControl__control23()
        __ctrl.Add(__ctrl2)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlAuthenticationMedthod() As RadioButtonList
        Dim __ctrl As RadioButtonList = New RadioButtonList()
        Me.AuthenticationMedthod = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "AuthenticationMedthod"
        __ctrl.RepeatDirection = RepeatDirection.Horizontal
        __ctrl.AutoPostBack = True
        Me.__BuildControl__control21(__ctrl.Items)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlADDomainNetBIOS() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.ADDomainNetBIOS = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ADDomainNetBIOS"
        __ctrl.MaxLength = 100
        __ctrl.Width = New Unit(255.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlADDomainLDAP() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.ADDomainLDAP = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ADDomainLDAP"
        __ctrl.MaxLength = 100
        __ctrl.Width = New Unit(255.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlWindowsSyncUserID() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.WindowsSyncUserID = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "WindowsSyncUserID"
        __ctrl.MaxLength = 50
        __ctrl.Width = New Unit(295.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlWindowsSyncPassword() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.WindowsSyncPassword = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "WindowsSyncPassword"
        __ctrl.MaxLength = 100
        __ctrl.Width = New Unit(295.0R, UnitType.Pixel)
        __ctrl.TextMode = TextBoxMode.Password
        __ctrl.AutoCompleteType = AutoCompleteType.Disabled
        CType(__ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlCheckPasswordButton1() As ImageButton
        Dim __ctrl As ImageButton = New ImageButton()
        Me.CheckPasswordButton1 = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "CheckPasswordButton1"
        __ctrl.ImageUrl = "~/images/checkpassword.png"
        __ctrl.ToolTip = "Check the password matches"
        __ctrl.TabIndex = 101
        __ctrl.CausesValidation = False
        __ctrl.OnClientClick = "ShowADCheckImage1();"
        __ctrl.ImageAlign = ImageAlign.AbsMiddle
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As ListItem
        Dim __ctrl As ListItem = New ListItem()
        __ctrl.Value = "True"
        __ctrl.Text = "Yes"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control26() As ListItem
        Dim __ctrl As ListItem = New ListItem()
        __ctrl.Value = "False"
        __ctrl.Selected = True
        __ctrl.Text = "No"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control24(ByVal __ctrl As ListItemCollection)
        Dim __ctrl1 As ListItem = Me.__BuildControl__control25()
        __ctrl.Add(__ctrl1)
        Dim __ctrl2 As ListItem = Me.__BuildControl__control26()
        __ctrl.Add(__ctrl2)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlFIPSMode() As RadioButtonList
        Dim __ctrl As RadioButtonList = New RadioButtonList()
        Me.FIPSMode = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "FIPSMode"
        __ctrl.RepeatDirection = RepeatDirection.Horizontal
        Me.__BuildControl__control24(__ctrl.Items)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlURLLabel() As Label
        Dim __ctrl As Label = New Label()
        Me.URLLabel = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "URLLabel"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlEmergencyAccessPassword() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.EmergencyAccessPassword = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "EmergencyAccessPassword"
        __ctrl.MaxLength = 100
        __ctrl.Width = New Unit(295.0R, UnitType.Pixel)
        __ctrl.TextMode = TextBoxMode.Password
        __ctrl.AutoCompleteType = AutoCompleteType.Disabled
        CType(__ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlConfirmPassword() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.ConfirmPassword = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ConfirmPassword"
        __ctrl.Width = New Unit(295.0R, UnitType.Pixel)
        __ctrl.MaxLength = 100
        __ctrl.TextMode = TextBoxMode.Password
        __ctrl.AutoCompleteType = AutoCompleteType.Disabled
        CType(__ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlEmailServer() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.EmailServer = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "EmailServer"
        __ctrl.MaxLength = 100
        __ctrl.Width = New Unit(255.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlPortNumber() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.PortNumber = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "PortNumber"
        __ctrl.MaxLength = 100
        __ctrl.Width = New Unit(255.0R, UnitType.Pixel)
        __ctrl.Text = "25"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMB_SMTPAddress() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.MB_SMTPAddress = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "MB_SMTPAddress"
        __ctrl.MaxLength = 100
        __ctrl.Width = New Unit(255.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control28() As ListItem
        Dim __ctrl As ListItem = New ListItem()
        __ctrl.Value = "True"
        __ctrl.Selected = True
        __ctrl.Text = "Yes"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control29() As ListItem
        Dim __ctrl As ListItem = New ListItem()
        __ctrl.Value = "False"
        __ctrl.Text = "No"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control27(ByVal __ctrl As ListItemCollection)
        Dim __ctrl1 As ListItem = Me.__BuildControl__control28()
        __ctrl.Add(__ctrl1)
        Dim __ctrl2 As ListItem = Me.__BuildControl__control29()
        __ctrl.Add(__ctrl2)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlUseMailboxtoSend() As RadioButtonList
        Dim __ctrl As RadioButtonList = New RadioButtonList()
        Me.UseMailboxtoSend = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "UseMailboxtoSend"
        CType(__ctrl, IAttributeAccessor).SetAttribute("onclick", "showHideAccountSettings();")
        __ctrl.RepeatDirection = RepeatDirection.Horizontal
        Me.__BuildControl__control27(__ctrl.Items)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As ListItem
        Dim __ctrl As ListItem = New ListItem()
        __ctrl.Value = "True"
        __ctrl.Text = "Yes"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control32() As ListItem
        Dim __ctrl As ListItem = New ListItem()
        __ctrl.Selected = True
        __ctrl.Value = "False"
        __ctrl.Text = "No"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control30(ByVal __ctrl As ListItemCollection)
        Dim __ctrl1 As ListItem = Me.__BuildControl__control31()
        __ctrl.Add(__ctrl1)
        Dim __ctrl2 As ListItem = Me.__BuildControl__control32()
        __ctrl.Add(__ctrl2)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlMailTLS() As RadioButtonList
        Dim __ctrl As RadioButtonList = New RadioButtonList()
        Me.MailTLS = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "MailTLS"
        __ctrl.RepeatDirection = RepeatDirection.Horizontal
        Me.__BuildControl__control30(__ctrl.Items)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlUserName() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.UserName = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "UserName"
        __ctrl.MaxLength = 50
        __ctrl.Width = New Unit(255.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlPassword() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.Password = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "Password"
        __ctrl.MaxLength = 50
        __ctrl.TextMode = TextBoxMode.Password
        __ctrl.AutoCompleteType = AutoCompleteType.Disabled
        CType(__ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        __ctrl.Width = New Unit(255.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlDomainName() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.DomainName = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "DomainName"
        __ctrl.MaxLength = 50
        __ctrl.Width = New Unit(255.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMailboxSettings() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.MailboxSettings = __ctrl
        __ctrl.ID = "MailboxSettings"
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "display: block; vertical-align: top;")
        Dim __ctrl1, __ctrl2, __ctrl3 As TextBox
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4529, 422, True))
        __ctrl1 = Me.__BuildControlUserName()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4951, 422, True))
        __ctrl2 = Me.__BuildControlPassword()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5373, 383, True))
        __ctrl3 = Me.__BuildControlDomainName()
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>" & vbCrLf & "                                </tr>" & vbCrLf & "                            </table>" & vbCrLf & "                            "))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlProxyServer() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.ProxyServer = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ProxyServer"
        __ctrl.MaxLength = 100
        __ctrl.Width = New Unit(295.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlProxyUserName() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.ProxyUserName = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ProxyUserName"
        __ctrl.MaxLength = 100
        __ctrl.Width = New Unit(295.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlProxyPassword() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.ProxyPassword = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "ProxyPassword"
        __ctrl.MaxLength = 100
        __ctrl.Width = New Unit(295.0R, UnitType.Pixel)
        __ctrl.TextMode = TextBoxMode.Password
        __ctrl.AutoCompleteType = AutoCompleteType.Disabled
        CType(__ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMiscellaneousPage() As Telerik.Web.UI.RadPageView
        Dim __ctrl As Telerik.Web.UI.RadPageView = New Telerik.Web.UI.RadPageView()
        Me.MiscellaneousPage = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "MiscellaneousPage"
        Dim __ctrl1 As RadioButtonList
        Dim __ctrl2, __ctrl3, __ctrl4, __ctrl5 As TextBox
        Dim __ctrl6 As ImageButton
        Dim __ctrl7 As RadioButtonList
        Dim __ctrl8 As Label
        Dim __ctrl9, __ctrl10, __ctrl11, __ctrl12, __ctrl13 As TextBox
        Dim __ctrl14, __ctrl15 As RadioButtonList
        Dim __ctrl16 As HtmlGenericControl
        Dim __ctrl17, __ctrl18, __ctrl19 As TextBox
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5756, 696, True))
        __ctrl1 = Me.__BuildControlAuthenticationMedthod()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6452, 743, True))
        __ctrl2 = Me.__BuildControlADDomainNetBIOS()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(7195, 487, True))
        __ctrl3 = Me.__BuildControlADDomainLDAP()
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(7682, 1400, True))
        __ctrl4 = Me.__BuildControlWindowsSyncUserID()
        __parser.AddParsedSubObject(__ctrl4)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(9082, 634, True))
        __ctrl5 = Me.__BuildControlWindowsSyncPassword()
        __parser.AddParsedSubObject(__ctrl5)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
        __ctrl6 = Me.__BuildControlCheckPasswordButton1()
        __parser.AddParsedSubObject(__ctrl6)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(9716, 881, True))
        __ctrl7 = Me.__BuildControlFIPSMode()
        __parser.AddParsedSubObject(__ctrl7)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(10597, 515, True))
        __ctrl8 = Me.__BuildControlURLLabel()
        __parser.AddParsedSubObject(__ctrl8)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(11112, 282, True))
        __ctrl9 = Me.__BuildControlEmergencyAccessPassword()
        __parser.AddParsedSubObject(__ctrl9)
        __parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                 </tr>" & vbCrLf & "                                 <tr>" & vbCrLf & "                                     <td style=""width: 130px;"">Confirm Password: <span class=""requiredField"">*</span></td>" & vbCrLf & "                                     <td>"))
        __ctrl10 = Me.__BuildControlConfirmPassword()
        __parser.AddParsedSubObject(__ctrl10)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(11394, 892, True))
        __ctrl11 = Me.__BuildControlEmailServer()
        __parser.AddParsedSubObject(__ctrl11)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(12286, 438, True))
        __ctrl12 = Me.__BuildControlPortNumber()
        __parser.AddParsedSubObject(__ctrl12)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(12724, 437, True))
        __ctrl13 = Me.__BuildControlMB_SMTPAddress()
        __parser.AddParsedSubObject(__ctrl13)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(13161, 433, True))
        __ctrl14 = Me.__BuildControlUseMailboxtoSend()
        __parser.AddParsedSubObject(__ctrl14)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(13594, 431, True))
        __ctrl15 = Me.__BuildControlMailTLS()
        __parser.AddParsedSubObject(__ctrl15)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>" & vbCrLf & "                                </tr>" & vbCrLf & "                            </table>" & vbCrLf & "                            "))
        __ctrl16 = Me.__BuildControlMailboxSettings()
        __parser.AddParsedSubObject(__ctrl16)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(14025, 926, True))
        __ctrl17 = Me.__BuildControlProxyServer()
        __parser.AddParsedSubObject(__ctrl17)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(14951, 657, True))
        __ctrl18 = Me.__BuildControlProxyUserName()
        __parser.AddParsedSubObject(__ctrl18)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(15608, 540, True))
        __ctrl19 = Me.__BuildControlProxyPassword()
        __parser.AddParsedSubObject(__ctrl19)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(16148, 320, True))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlRadMultiPage1() As Telerik.Web.UI.RadMultiPage
        Dim __ctrl As Telerik.Web.UI.RadMultiPage = New Telerik.Web.UI.RadMultiPage()
        Me.RadMultiPage1 = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "RadMultiPage1"
        __ctrl.SelectedIndex = 0
        Dim __ctrl1 As Telerik.Web.UI.RadPageView
        Dim __parser As IParserAccessor
        __ctrl.Width = New Unit(1000.0R, UnitType.Pixel)
        __ctrl.CssClass = "multiPage"
        __parser = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        " & vbCrLf & "        <!-- Beginning of Miscellaneous Tab -->" & vbCrLf & "        "))
        __ctrl1 = Me.__BuildControlMiscellaneousPage()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <!-- End of Miscellaneous Tab -->" & vbCrLf & "        "))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlNextButton() As LinkButton
        Dim __ctrl As LinkButton = New LinkButton()
        Me.NextButton = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "NextButton"
        __ctrl.CssClass = "stLink2"
        __ctrl.OnClientClick = "DisableNextButton(); return false;"
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl("Next"))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMainPanel() As Telerik.Web.UI.RadAjaxPanel
        Dim __ctrl As Telerik.Web.UI.RadAjaxPanel = New Telerik.Web.UI.RadAjaxPanel()
        Me.MainPanel = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "MainPanel"
        Dim __ctrl1 As Image
        Dim __ctrl2 As Telerik.Web.UI.RadTabStrip
        Dim __ctrl3 As Telerik.Web.UI.RadMultiPage
        Dim __ctrl4 As LinkButton
        Dim __parser As IParserAccessor
        __ctrl.Width = New Unit(100.0R, UnitType.Percentage)
        __ctrl.Height = New Unit(100.0R, UnitType.Percentage)
        __ctrl.CssClass = "mainPanel"
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "overflow: auto;")
        __parser = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf & "                <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf & "         <div class=""title"">"))
        __ctrl1 = Me.__BuildControlImage1()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(16468, 264, True))
        __ctrl2 = Me.__BuildControlRadTabStrip1()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <!-- no spaces between the tabstrip and multipage, in order to remove unnecessary whitespace -->" & vbCrLf & "        "))
        __ctrl3 = Me.__BuildControlRadMultiPage1()
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div style=""width: 1002px; text-align:right; padding-top: 10px;"">"))
        __ctrl4 = Me.__BuildControlNextButton()
        __parser.AddParsedSubObject(__ctrl4)
        __parser.AddParsedSubObject(New LiteralControl("</div>" & vbCrLf & vbCrLf & "        <!-- End of Content Area -->" & vbCrLf & "        <br />" & vbCrLf & "        </div>" & vbCrLf & "        </div>" & vbCrLf & "        "))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlPopUpMessage() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.PopUpMessage = __ctrl
        __ctrl.ID = "PopUpMessage"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "popupmessage")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlform1() As HtmlForm
        Dim __ctrl As HtmlForm = New HtmlForm()
        Me.form1 = __ctrl
        __ctrl.ID = "form1"
        Dim __ctrl1 As Telerik.Web.UI.RadScriptManager
        Dim __ctrl2 As Telerik.Web.UI.RadAjaxManager
        Dim __ctrl3 As Telerik.Web.UI.RadAjaxPanel
        Dim __ctrl4 As HtmlGenericControl
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     "))
        __ctrl1 = Me.__BuildControlRadScriptManager1()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        __ctrl2 = Me.__BuildControlRadAjaxManager1()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "        "))
        __ctrl3 = Me.__BuildControlMainPanel()
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & vbCrLf & "        "))
        __ctrl4 = Me.__BuildControlPopUpMessage()
        __parser.AddParsedSubObject(__ctrl4)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As setup_systemsettings_aspx)
        __ctrl.ViewStateEncryptionMode = System.Web.UI.ViewStateEncryptionMode.Always
        Me.InitializeCulture()
        Dim __ctrl1 As HtmlHead
        Dim __ctrl2 As HtmlForm
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
        __ctrl1 = Me.__BuildControlHead1()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body class=""helpBody"">" & vbCrLf & "    "))
        __ctrl2 = Me.__BuildControlform1()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>"))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(setup_systemsettings_aspx.__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(setup_systemsettings_aspx.__fileDependencies)
        Me.ValidateRequestMode = System.Web.UI.ValidateRequestMode.Disabled
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1566615524
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
