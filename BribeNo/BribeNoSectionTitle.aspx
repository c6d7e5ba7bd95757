<%@ Page Language="C#" AutoEventWireup="false" Inherits="BribeNo.BribeNoSectionTitle" %>
<!DOCTYPE html>
<html>
<head><title>Easy Script - Title</title><link rel="stylesheet" href="host.css" /><script src="host.js"></script>
<script>
    function CloseTitle() {
        if (window.parent != window) window.parent.SysCloseModalPopup();
        else location.href = 'BribeNoSection.aspx?BCAction=1&ID=' + SysGet('SectionID');
    }
</script>
</head>
<body>
<form id="form1" runat="server">
<ex:InputField ID="SectionID" runat="server" Hidden="true" />
<ex:InputField ID="RemoveTranslation" runat="server" Hidden="true" />
<ex:CardControl ID="Card" runat="server">
    <ex:Header ID="hdr" runat="server" />
    <ex:ButtonBar ID="Buttons" runat="server">
        <ex:Button ID="btnSave" runat="server" Caption="Save" OnClientClick="SysSubmit();" />
        <ex:Button ID="btnDelete" runat="server" Caption="Remove translations" OnClientClick="if (confirm('Remove the translations?')) { SysSetValue('RemoveTranslation', 1); SysSubmit(); }" />
        <ex:Button ID="btnClose" runat="server" Caption="Close" OnClientClick="CloseTitle();" />
    </ex:ButtonBar>
    <ex:BCErrorMessages ID="errMsg" runat="server" />
    <ex:CardRow ID="Cardrow2" runat="server"><ex:CardColumn ID="Cardcolumn2" runat="server">
        <ex:CardSection ID="csTitle" runat="server" Caption="Title">
            <ex:CardField ID="cfTitle" runat="server" Caption="Title"><ex:InputField ID="Caption" runat="server" /> <ex:Literal ID="CaptionCurrentLanguage" runat="server" /></ex:CardField>
        </ex:CardSection>
        <ex:CardSection ID="csLanguages" runat="server" Caption="Translations">
            <ex:CardField ID="cfLanguages" runat="server" ShowLabel="false">
                <ex:Literal ID="litLanguages" runat="server" />
                <ex:ListView ID="lstLanguages" runat="server">
                    <ex:ListViewColumn runat="server" Caption="Language" Sortable="false" />
                    <ex:ListViewColumn runat="server" Caption="Title" Sortable="false" />
                </ex:ListView>
            </ex:CardField>
        </ex:CardSection>
    </ex:CardColumn></ex:CardRow>
</ex:CardControl>
</form>
</body>
</html>
