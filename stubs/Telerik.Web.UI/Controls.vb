' Stand-in for Telerik UI for ASP.NET AJAX, which is not served here: only the types and members
' that the System Settings page uses, built on ASP.NET's own controls. Postbacks are full postbacks.

Namespace Telerik.Web.UI

    Public Enum TabStripOrientation
        HorizontalTop
    End Enum

    Public Class RadScriptManager
        Inherits ScriptManager
    End Class

    Public Class AjaxUpdatedControl
        Public Property ControlID As String
        Public Property UpdatePanelRenderMode As UpdatePanelRenderMode
    End Class

    Public Class AjaxUpdatedControlsCollection
        Inherits List(Of AjaxUpdatedControl)
    End Class

    Public Class AjaxSetting
        Public Property AjaxControlID As String
        Public ReadOnly Property UpdatedControls As New AjaxUpdatedControlsCollection()
    End Class

    Public Class AjaxSettingsCollection
        Inherits List(Of AjaxSetting)
    End Class

    ' Keeps its settings, renders no tag, and shows Alert messages in the browser.
    Public Class RadAjaxManager
        Inherits WebControl

        Public ReadOnly Property AjaxSettings As New AjaxSettingsCollection()

        Public Sub Alert(ByVal message As String)
            Page.ClientScript.RegisterStartupScript(GetType(RadAjaxManager), "Alert", "alert('" & HttpUtility.JavaScriptStringEncode(message) & "');", True)
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        End Sub
    End Class

    Public Class RadTab
        Inherits Control

        Public Property Text As String
    End Class

    Public Class RadTabCollection
        Inherits List(Of RadTab)
    End Class

    ' A row of tab captions, the selected one marked.
    Public Class RadTabStrip
        Inherits WebControl

        Public Property Orientation As TabStripOrientation
        Public Property SelectedIndex As Integer
        Public Property MultiPageID As String
        Public Property Skin As String
        Public Property CausesValidation As Boolean
        Public ReadOnly Property Tabs As New RadTabCollection()

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
            CssClass = "RadTabStrip"
        End Sub

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            For i As Integer = 0 To Tabs.Count - 1
                writer.AddAttribute(HtmlTextWriterAttribute.Class, If(i = SelectedIndex, "rtsSelected", "rtsLink"))
                writer.RenderBeginTag(HtmlTextWriterTag.Span)
                writer.WriteEncodedText(Tabs(i).Text)
                writer.RenderEndTag()
            Next
        End Sub
    End Class

    Public Class RadPageView
        Inherits Panel
    End Class

    ' Renders its markup and only the selected page view.
    Public Class RadMultiPage
        Inherits Panel

        Public Property SelectedIndex As Integer

        Protected Overrides Sub RenderChildren(ByVal writer As HtmlTextWriter)
            Dim index As Integer = 0
            For Each child As Control In Controls
                If TypeOf child Is RadPageView Then
                    If index = SelectedIndex Then child.RenderControl(writer)
                    index += 1
                Else
                    child.RenderControl(writer)
                End If
            Next
        End Sub
    End Class

    Public Class RadAjaxPanel
        Inherits Panel
    End Class

End Namespace
