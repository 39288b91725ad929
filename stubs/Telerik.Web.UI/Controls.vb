' Stand-in for the commercial Telerik UI controls (Telerik.Web.UI), which can't be had here:
' only what the site's pages use, built on the plain ASP.NET controls and the ASP.NET AJAX client library.

'A container whose children may hold code blocks
Public Class RadCodeBlock
    Inherits Control
End Class

Public Class RadScriptManager
    Inherits ScriptManager
End Class

'Makes no Ajax requests: the controls that it names post back in full
<ParseChildren(True)>
Public Class RadAjaxManager
    Inherits Control

    Public Property AsyncPostBackTimeout As Integer

    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property AjaxSettings As New List(Of AjaxSetting)
End Class

Public Class AjaxSetting
    Public Property AjaxControlID As String

    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property UpdatedControls As New List(Of AjaxUpdatedControl)
End Class

Public Class AjaxUpdatedControl
    Public Property ControlID As String
    Public Property UpdatePanelRenderMode As UpdatePanelRenderMode
End Class

Public Class RadAjaxPanel
    Inherits Panel
End Class

Public Class RadComboBoxItem
    Public Property Text As String
    Public Property Value As String
    Public Property IsSeparator As Boolean
    Public Property CssClass As String
    Public Property Style As String
End Class

'A <select>; on the client a Sys.UI.Control that $find returns, calling OnClientSelectedIndexChanged on each change
<ParseChildren(True)>
Public Class RadComboBox
    Inherits WebControl

    Private Const ClientClass As String = "Type.registerNamespace('Telerik.Web.UI');
Telerik.Web.UI.RadComboBox = function (element) { Telerik.Web.UI.RadComboBox.initializeBase(this, [element]); };
Telerik.Web.UI.RadComboBox.prototype = {
    get_selectedItem: function () { var element = this.get_element(); return { get_value: function () { return element.value; } }; }
};
Telerik.Web.UI.RadComboBox.registerClass('Telerik.Web.UI.RadComboBox', Sys.UI.Control);"

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Select)
    End Sub

    Public Property Skin As String
    Public Property MaxHeight As Unit
    Public Property OnClientSelectedIndexChanged As String

    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property Items As New List(Of RadComboBoxItem)

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        ScriptManager.RegisterStartupScript(Me, GetType(RadComboBox), "RadComboBox", ClientClass, True)
        ScriptManager.RegisterStartupScript(Me, GetType(RadComboBox), ClientID, String.Format(
            "$addHandler($create(Telerik.Web.UI.RadComboBox, null, null, null, $get('{0}')).get_element(), 'change', function () {{ {1}($find('{0}'), null); }});",
            ClientID, OnClientSelectedIndexChanged), True)
    End Sub

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        For Each item In Items
            If item.IsSeparator Then writer.AddAttribute(HtmlTextWriterAttribute.Disabled, "disabled")
            writer.AddAttribute(HtmlTextWriterAttribute.Value, item.Value)
            writer.AddAttribute(HtmlTextWriterAttribute.Class, item.CssClass)
            writer.AddAttribute(HtmlTextWriterAttribute.Style, item.Style)
            writer.RenderBeginTag(HtmlTextWriterTag.Option)
            writer.WriteEncodedText(item.Text)
            writer.RenderEndTag()
        Next
    End Sub
End Class
