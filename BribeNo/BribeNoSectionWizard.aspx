<%@ Page Language="C#" AutoEventWireup="false" Inherits="BribeNo.BribeNoSectionWizard" %>
<!DOCTYPE html>
<html>
<head><title>Easy Script - Wizard</title><link rel="stylesheet" href="host.css" /><script src="host.js"></script>
<script>
    function AddPrimaryKeyProperty(inputName, keyValue) {
        var input = document.getElementById(inputName);
        var at = input.selectionStart != null ? input.selectionStart : input.value.length;
        input.value = input.value.substring(0, at) + keyValue + input.value.substring(at);
        input.focus();
    }
</script>
</head>
<body>
<form id="form1" runat="server">
<ex:InputField ID="PageID" runat="server" Hidden="true" />
<ex:InputField ID="PageMode" runat="server" Hidden="true" />
<ex:InputField ID="Generate" runat="server" Hidden="true" />
<ex:InputField ID="DeleteLineID" runat="server" Hidden="true" />
<ex:InputField ID="AddLine" runat="server" Hidden="true" />
<ex:InputField ID="CurrentElementID" runat="server" Hidden="true" />
<ex:CardControl ID="Card" runat="server">
    <ex:Header ID="hdr" runat="server" />
    <ex:ButtonBar ID="Buttons" runat="server">
        <ex:Button ID="btnOk" runat="server" Caption="OK" OnClientClick="SysSetValue('Generate', 1); SysSubmit();" />
        <ex:Button ID="btnAdd" runat="server" Caption="Add" OnClientClick="SysSetValue('AddLine', 1); SysSubmit();" />
        <ex:Button ID="btnClose" runat="server" Caption="Close" OnClientClick="window.parent.SysCloseModalPopup();" />
    </ex:ButtonBar>
    <ex:BCErrorMessages ID="errMsg" runat="server" />
    <ex:CardRow ID="crPropertyBrowser" runat="server"><ex:CardColumn ID="ccPropertyBrowser" runat="server">
        <ex:CardSection ID="csPropertyBrowser" runat="server" Caption="Property">
            <ex:CardField ID="cfPropertyBrowser" runat="server" Caption="Property"><ex:BrowseField ID="PropertyBrowser" runat="server" /></ex:CardField>
        </ex:CardSection>
    </ex:CardColumn></ex:CardRow>
    <ex:CardRow ID="crEasyList" runat="server"><ex:CardColumn ID="ccEasyList" runat="server">
        <ex:CardSection ID="csEasyList" runat="server" Caption="Easy List">
            <ex:CardField ID="cfEasyList" runat="server" Caption="Easy List"><ex:BrowseField ID="bfEasyList" runat="server" ListValues="select ID, Description from Absences order by Description" /></ex:CardField>
            <ex:CardField ID="csEasyListType" runat="server" Caption="Type">
                <ex:ComboBox ID="EasyListType" runat="server"><ex:ListItem runat="server" Value="1" Caption="iframe" /><ex:ListItem runat="server" Value="2" Caption="div" /></ex:ComboBox>
            </ex:CardField>
        </ex:CardSection>
    </ex:CardColumn></ex:CardRow>
    <ex:CardRow ID="crButtons" runat="server"><ex:CardColumn ID="ccButtons" runat="server">
        <ex:CardSection ID="csButtonsSettings" runat="server" Caption="Settings">
            <ex:CardField ID="cfButtonsAlignment" runat="server" Caption="Alignment">
                <ex:ComboBox ID="ButtonsAlignment" runat="server"><ex:ListItem runat="server" Value="1" Caption="Left" /><ex:ListItem runat="server" Value="2" Caption="Right" /></ex:ComboBox>
            </ex:CardField>
        </ex:CardSection>
        <ex:CardSection ID="csButtons" runat="server" Caption="Buttons">
            <ex:ListView ID="lstButtons" runat="server">
                <ex:ListViewColumn runat="server" Caption="Title" Sortable="false" />
                <ex:ListViewColumn runat="server" Caption="URL" Sortable="false" />
                <ex:ListViewColumn runat="server" Caption="JavaScript" Sortable="false" />
                <ex:ListViewColumn runat="server" Caption="" Sortable="false" />
            </ex:ListView>
        </ex:CardSection>
    </ex:CardColumn></ex:CardRow>
    <ex:CardRow ID="crMonitor" runat="server"><ex:CardColumn ID="ccMonitor" runat="server">
        <ex:CardSection ID="csMonitor" runat="server" Caption="Monitor" />
    </ex:CardColumn></ex:CardRow>
    <ex:CardRow ID="crMonitorReplace" runat="server"><ex:CardColumn ID="ccMonitorReplace" runat="server">
        <ex:CardSection ID="csMonitorReplace" runat="server" Caption="Monitor items">
            <ex:ListView ID="lstMonitorReplace" runat="server">
                <ex:ListViewColumn runat="server" Caption="Monitor ID" Sortable="false" />
                <ex:ListViewColumn runat="server" Caption="URL" Sortable="false" />
                <ex:ListViewColumn runat="server" Caption="Title" Sortable="false" />
                <ex:ListViewColumn runat="server" Caption="" Sortable="false" />
            </ex:ListView>
        </ex:CardSection>
    </ex:CardColumn></ex:CardRow>
</ex:CardControl>
</form>
</body>
</html>
