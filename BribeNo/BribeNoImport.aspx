<%@ Page Language="C#" AutoEventWireup="false" Inherits="BribeNo.BribeNoImport" %>
<!DOCTYPE html>
<html>
<head><title>Easy Script - Import</title><style id="ExactCSS" runat="server">@import url(host.css);</style><script src="host.js"></script></head>
<body>
<form id="form1" runat="server" enctype="multipart/form-data">
<ex:CardControl ID="Card" runat="server">
    <ex:Header ID="hdr" runat="server" Caption="Easy Script - Import" />
    <ex:HeaderButton ID="hbFavorite" runat="server" />
    <ex:ButtonBar ID="Buttons" runat="server">
        <ex:Button ID="btnDisplay" runat="server" Caption="Show" OnClientClick="SysSubmit();" />
        <ex:Button ID="btnImport" runat="server" Caption="Import" OnClientClick="SysSubmit();" />
        <ex:Button ID="btnClose" runat="server" Caption="Close" navigateURL="BribeNoSections.aspx" />
    </ex:ButtonBar>
    <ex:BCErrorMessages ID="errmsg" runat="server" />
    <ex:CardRow ID="crImport" runat="server"><ex:CardColumn ID="ccImport" runat="server">
        <ex:CardSection ID="csImport" runat="server" Caption="File">
            <ex:CardField ID="cfFile" runat="server" Caption="Exported file"><input type="file" id="FileAttachment" name="FileAttachment" runat="server" /></ex:CardField>
        </ex:CardSection>
        <ex:CardListView ID="clvConfirm" runat="server" Caption="Sections to import">
            <ex:ListView ID="lvConfirm" runat="server" OnGetData="lvConfirm_OnGetData">
                <ex:ListViewCheckBoxColumn ID="cCheck" runat="server" />
                <ex:ListViewColumn runat="server" Caption="Title" Sortable="false" />
                <ex:ListViewColumn runat="server" Caption="Exists" Sortable="false" />
            </ex:ListView>
        </ex:CardListView>
    </ex:CardColumn></ex:CardRow>
</ex:CardControl>
</form>
</body>
</html>
