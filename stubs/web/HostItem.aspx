<%@ Page Language="C#" AutoEventWireup="false" Inherits="Exact.Web.UI.Page.Base" %>
<%-- Stand-in for the host: a host page, the card of an item (business component HostItems), on which the
     add-on puts its sections. Open it as HostItem.aspx?ItemID=1. --%>
<script runat="server">
    protected override void OnLoad(EventArgs e)
    {
        base.OnLoad(e);
        if (ItemID.Value == null) return;
        var bc = new Exact.Repository.BusinessComponent(env, "HostItems");
        bc.Edit(ItemID.Value);
        Code.Value = bc.Prop("Code").Value;
        Description.Value = bc.Prop("Description").Value;
        Amount.Value = bc.Prop("Amount").Value;
    }
</script>
<!DOCTYPE html>
<html>
<head><title>Item</title><link rel="stylesheet" href="host.css" /><script src="host.js"></script></head>
<body>
<form id="form1" runat="server">
<ex:CardControl ID="Card" runat="server">
    <ex:Header ID="hdr" runat="server" Caption="Item" />
    <ex:ButtonBar ID="Buttons" runat="server">
        <ex:Button ID="btnRefresh" runat="server" Caption="Refresh" OnClientClick="SysSubmit();" />
        <ex:Button ID="btnSections" runat="server" Caption="Easy Script" navigateURL="BribeNoSections.aspx" />
    </ex:ButtonBar>
    <ex:CardRow ID="crMain" runat="server">
        <ex:CardColumn ID="ccMain" runat="server">
            <ex:CardSection ID="csItem" runat="server" Caption="Item">
                <ex:CardField ID="cfItemID" runat="server" Caption="Item ID"><ex:InputField ID="ItemID" runat="server" Size="8" /></ex:CardField>
                <ex:CardField ID="cfCode" runat="server" Caption="Code"><ex:InputField ID="Code" runat="server" Enabled="false" /></ex:CardField>
                <ex:CardField ID="cfDescription" runat="server" Caption="Description"><ex:InputField ID="Description" runat="server" Enabled="false" /></ex:CardField>
                <ex:CardField ID="cfAmount" runat="server" Caption="Amount"><ex:InputField ID="Amount" runat="server" Enabled="false" /></ex:CardField>
            </ex:CardSection>
        </ex:CardColumn>
    </ex:CardRow>
</ex:CardControl>
</form>
</body>
</html>
