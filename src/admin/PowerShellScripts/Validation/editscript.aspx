<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="editscript.aspx.vb" Inherits="admin_powershellscripts_validation_editscript" ViewStateEncryptionMode="Always" %>
<%@ Register Assembly="Telerik.Web.UI" Namespace="Telerik.Web.UI" TagPrefix="telerik" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <link href="~/App_Themes/stylesheet-8000.css" type="text/css" rel="stylesheet" />

<script type="text/javascript" src="/App_JScript/jquery-1.12.4.min.js"></script>
<script type="text/javascript" src="/App_JScript/cs_library-8397.min.js"></script>
    <script src="/App_JScript/ace.js" type="text/javascript" charset="utf-8"></script>
    <script src="/App_JScript/mode-powershell.js"></script>
    <style type="text/css" media="screen">

        #editor { 
            position: relative;
            top: 0;
            right: 0;
            bottom: 0;
            left: 0;
        }

        #editor {
            border: 1px solid #DDD;
            border-radius: 4px;
            border-bottom-right-radius: 0px;
            margin-top: 5px;
        }
    </style>
        <script>
            //Carry the editor's text in the postback of the Save link
            function ProcessSave() {
                document.getElementById("HiddenScript").value = editor.getValue();
            }

            //Ctrl-S saves as the Save link does, in place of the browser's own save
            $(document).keydown(function (e) {
                if (e.ctrlKey && e.which == 83) {
                    e.preventDefault();
                    document.getElementById("SaveButton").click();
                }
            });
        </script>

    <telerik:RadCodeBlock ID="RadCodeBlock2" runat="server">
    <script type="text/javascript">

        var PassiveNode = "<%= Session("PassiveNode") %>";

        function InsertVariable()
        {
            editor.insert($find("<%= ScriptVariables.ClientID %>").get_selectedItem().get_value());
        }
    </script>
    </telerik:RadCodeBlock>
    
    <title></title>
    <asp:Literal ID="litHead" runat="server"></asp:Literal>
</head>
<body>
    <form id="form1" runat="server">
        <telerik:RadScriptManager ID="RadScriptManager1" runat="server" AsyncPostBackTimeout="3600"></telerik:RadScriptManager>
        <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" AsyncPostBackTimeout="3600">
            <AjaxSettings>
                <telerik:AjaxSetting AjaxControlID="SaveButton">
                    <UpdatedControls>
                        <telerik:AjaxUpdatedControl ControlID="SaveButton" UpdatePanelRenderMode="Inline" />
                    </UpdatedControls>
                </telerik:AjaxSetting>
            </AjaxSettings>
        </telerik:RadAjaxManager>

        <div id="outerPageContainer" class="outerPageContainer">
            <telerik:RadAjaxPanel ID="MainPanel" runat="server" Width="100%" CssClass="mainPanel" Style="overflow: auto;">
                <div id="innerPageContainer" class="innerPageContainer" style="overflow: visible;">
                    <div id="paddingContainer" class="paddingContainer">
                        <div class="title">
                            <asp:Image runat="server" ID="Image2" ImageUrl="~/images/black-powershell-16.png" ImageAlign="NotSet" style="margin-bottom: -2px;" />&nbsp;Edit Password Validation Script</div>
                        <div class="line" style="width: 290px;"></div>
                        <div id="Div1" class="innerPageContainer" style="overflow: hidden;">
                            Please make changes to the script below as appropiate, then click on the 'Save' button below, or press Ctrl-S.
                            <div style="float: right;">
                                <telerik:RadComboBox runat="server" ID="ScriptVariables" Skin="Metro" Width="260" MaxHeight="300" OnClientSelectedIndexChanged="InsertVariable" style="padding-right: 5px;">
                                    <Items>
                                        <telerik:RadComboBoxItem Text="Insert Variable" Value="" />

                                        <telerik:RadComboBoxItem Text="Host and Dependency Fields" IsSeparator="true" CssClass="BaseColor" style="height: 16px !important;" />

                                        <telerik:RadComboBoxItem Text="[HostName]" Value="[HostName]" />
                                        <telerik:RadComboBoxItem Text="[SQLInstanceName]" Value="[SQLInstanceName]" />
                                        <telerik:RadComboBoxItem Text="[DatabasePort]" Value="[DatabasePort]" />
                                        <telerik:RadComboBoxItem Text="[RemoteConnectionPort]" Value="[RemoteConnectionPort]" />
                                        <telerik:RadComboBoxItem Text="[PasswordstateBinFolderPath]" Value="[PasswordstateBinFolderPath]" />
                                        <telerik:RadComboBoxItem Text="[OperatingSystem]" Value="[OperatingSystem]" />
                                        <telerik:RadComboBoxItem Text="[PrivilegedAccountUserName]" Value="[PrivilegedAccountUserName]" />
                                        <telerik:RadComboBoxItem Text="[PrivilegedAccountPassword]" Value="[PrivilegedAccountPassword]" />

                                        <telerik:RadComboBoxItem Text="Password Fields" IsSeparator="true" CssClass="BaseColor" style="height: 16px !important;" />

                                        <telerik:RadComboBoxItem Text="[Title]" Value="[Title]" />
                                        <telerik:RadComboBoxItem Text="[UserName]" Value="[UserName]" />
                                        <telerik:RadComboBoxItem Text="[CurrentPassword]" Value="[CurrentPassword]" />
                                        <telerik:RadComboBoxItem Text="[URL]" Value="[URL]" />
                                        <telerik:RadComboBoxItem Text="[GenericField1]" Value="[GenericField1]" />
                                        <telerik:RadComboBoxItem Text="[GenericField2]" Value="[GenericField2]" />
                                        <telerik:RadComboBoxItem Text="[GenericField3]" Value="[GenericField3]" />
                                        <telerik:RadComboBoxItem Text="[GenericField4]" Value="[GenericField4]" />
                                        <telerik:RadComboBoxItem Text="[GenericField5]" Value="[GenericField5]" />
                                        <telerik:RadComboBoxItem Text="[GenericField6]" Value="[GenericField6]" />
                                        <telerik:RadComboBoxItem Text="[GenericField7]" Value="[GenericField7]" />
                                        <telerik:RadComboBoxItem Text="[GenericField8]" Value="[GenericField8]" />
                                        <telerik:RadComboBoxItem Text="[GenericField9]" Value="[GenericField9]" />
                                        <telerik:RadComboBoxItem Text="[GenericField10]" Value="[GenericField10]" />
                                    </Items>
                                </telerik:RadComboBox>
                            </div>
                            
                            <br /><br />

                            <div runat="server" id="editor"></div>   

                        </div>
                    </div>
                </div>

            </telerik:RadAjaxPanel>


        </div>
        
        <div class="popupFooter">
            <asp:Label ID="PermissionLabel" runat="server" Text="" Visible="False" ForeColor="#CC0033"></asp:Label>&nbsp;&nbsp;
            <asp:LinkButton ID="SaveButton" runat="server" OnClientClick="ProcessSave();" CssClass="stLink2" Text="Save"></asp:LinkButton>
            <asp:LinkButton ID="CancelButton" runat="server" OnClientClick="CloseWindow();" CssClass="stLink2" Text="Cancel" style="margin-right: 25px;"></asp:LinkButton>
        </div>

        <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
            <script>
                var editor = ace.edit("editor");
                editor.setShowPrintMargin(false);
                editor.getSession().setMode("ace/mode/powershell"); //PowerShell Script

                var WindowHeight = parseInt(top.self.innerHeight * .8);
                var WindowWidth = parseInt(top.self.innerWidth * .8);

                $("#editor").height(WindowHeight - 225);
                $("#editor").width(WindowWidth - 50);

                //Give the editor focus so we can capture Ctrl-S
                editor.focus();
                editor.gotoLine(1);
            </script>
         </telerik:RadCodeBlock>


        <textarea runat="server" id="HiddenScript" style="display: none;"></textarea>
        <asp:TextBox runat="server" ID="ScriptName" style="display: none;" />
    </form>
</body>
</html>
