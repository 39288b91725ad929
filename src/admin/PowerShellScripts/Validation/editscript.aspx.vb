Partial Class admin_powershellscripts_validation_editscript
    Inherits System.Web.UI.Page

    'One file a script, kept in App_Data so that it is never served
    Private Function ScriptPath() As String
        ' Path.GetFileName keeps only the last segment of the name, so "../OpenTest" maps to
        ' OpenTest.ps1 in this folder.
        Return Server.MapPath("~/App_Data/PowerShellScripts/Validation/" & Path.GetFileName(ScriptName.Text) & ".ps1")
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The file is read only on the first request, so a postback never reloads it over the text
        ' being saved.
        If Not IsPostBack Then
            ScriptName.Text = Request.QueryString("ScriptName")
            editor.InnerText = File.ReadAllText(ScriptPath())
        End If
    End Sub

    Protected Sub SaveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveButton.Click
        ' The file is replaced with the hidden field's value, and the editor is given the same
        ' text so a window that stays open shows what was stored.
        File.WriteAllText(ScriptPath(), HiddenScript.Value)
        editor.InnerText = HiddenScript.Value
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "CloseWindow", "CloseWindow();", True)
    End Sub
End Class
