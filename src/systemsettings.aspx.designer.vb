Partial Public Class setup_systemsettings

    '''<summary>
    '''litHead control.
    '''</summary>
    Protected WithEvents litHead As Global.System.Web.UI.WebControls.Literal

    '''<summary>
    '''Head1 control.
    '''</summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''RadScriptManager1 control.
    '''</summary>
    Protected WithEvents RadScriptManager1 As Global.Telerik.Web.UI.RadScriptManager

    '''<summary>
    '''RadAjaxManager1 control.
    '''</summary>
    Protected WithEvents RadAjaxManager1 As Global.Telerik.Web.UI.RadAjaxManager

    '''<summary>
    '''Image1 control.
    '''</summary>
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''RadTabStrip1 control.
    '''</summary>
    Protected WithEvents RadTabStrip1 As Global.Telerik.Web.UI.RadTabStrip

    '''<summary>
    '''AuthenticationMedthod control.
    '''</summary>
    Protected WithEvents AuthenticationMedthod As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''ADDomainNetBIOS control.
    '''</summary>
    Protected WithEvents ADDomainNetBIOS As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ADDomainLDAP control.
    '''</summary>
    Protected WithEvents ADDomainLDAP As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''WindowsSyncUserID control.
    '''</summary>
    Protected WithEvents WindowsSyncUserID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''WindowsSyncPassword control.
    '''</summary>
    Protected WithEvents WindowsSyncPassword As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CheckPasswordButton1 control.
    '''</summary>
    Protected WithEvents CheckPasswordButton1 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''FIPSMode control.
    '''</summary>
    Protected WithEvents FIPSMode As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''URLLabel control.
    '''</summary>
    Protected WithEvents URLLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''EmergencyAccessPassword control.
    '''</summary>
    Protected WithEvents EmergencyAccessPassword As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ConfirmPassword control.
    '''</summary>
    Protected WithEvents ConfirmPassword As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''EmailServer control.
    '''</summary>
    Protected WithEvents EmailServer As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PortNumber control.
    '''</summary>
    Protected WithEvents PortNumber As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''MB_SMTPAddress control.
    '''</summary>
    Protected WithEvents MB_SMTPAddress As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''UseMailboxtoSend control.
    '''</summary>
    Protected WithEvents UseMailboxtoSend As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''MailTLS control.
    '''</summary>
    Protected WithEvents MailTLS As Global.System.Web.UI.WebControls.RadioButtonList

    '''<summary>
    '''UserName control.
    '''</summary>
    Protected WithEvents UserName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Password control.
    '''</summary>
    Protected WithEvents Password As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DomainName control.
    '''</summary>
    Protected WithEvents DomainName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''MailboxSettings control.
    '''</summary>
    Protected WithEvents MailboxSettings As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ProxyServer control.
    '''</summary>
    Protected WithEvents ProxyServer As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ProxyUserName control.
    '''</summary>
    Protected WithEvents ProxyUserName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ProxyPassword control.
    '''</summary>
    Protected WithEvents ProxyPassword As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''MiscellaneousPage control.
    '''</summary>
    Protected WithEvents MiscellaneousPage As Global.Telerik.Web.UI.RadPageView

    '''<summary>
    '''RadMultiPage1 control.
    '''</summary>
    Protected WithEvents RadMultiPage1 As Global.Telerik.Web.UI.RadMultiPage

    '''<summary>
    '''NextButton control.
    '''</summary>
    Protected WithEvents NextButton As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''MainPanel control.
    '''</summary>
    Protected WithEvents MainPanel As Global.Telerik.Web.UI.RadAjaxPanel

    '''<summary>
    '''PopUpMessage control.
    '''</summary>
    Protected WithEvents PopUpMessage As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
