<%@ Page Language="C#" AutoEventWireup="false" Inherits="BribeNo.BribeNoLicense" %>
<!DOCTYPE html>
<html>
<head><title>Easy Script - Licence</title><link rel="stylesheet" href="host.css" /><script src="host.js"></script></head>
<body>
<form id="form1" runat="server">
<ex:CardControl ID="Card" runat="server">
    <ex:Header ID="hdr" runat="server" Caption="Easy Script - Licence" />
    <ex:HeaderButton ID="hbFavorite" runat="server" />
    <ex:HeaderProperties ID="hdrProps" runat="server" />
    <ex:ButtonBar ID="btnBar" runat="server">
        <ex:Button ID="btnSave" runat="server" Caption="Save" CaptionID="0" OnClientClick="SysSubmit();" />
        <ex:Button ID="btnClose" runat="server" Caption="Close" navigateURL="BribeNoSections.aspx" />
    </ex:ButtonBar>
    <ex:BCErrorMessages ID="errLicense" runat="server" />
    <ex:CardRow ID="cr" runat="server"><ex:CardColumn ID="cc" runat="server">
        <ex:CardSection ID="csCurrent" runat="server" Caption="Current licence">
            <ex:CardField ID="cfAccountCode" runat="server" Caption="Customer"><ex:InputField ID="AccountCode" runat="server" Enabled="false" /></ex:CardField>
            <ex:CardField ID="cfLicenseName" runat="server" Caption="Name"><ex:InputField ID="LicenseName" runat="server" Enabled="false" /></ex:CardField>
            <ex:CardField ID="cfStartDate" runat="server" Caption="Start date"><ex:DateField ID="StartDate" runat="server" Enabled="false" /></ex:CardField>
            <ex:CardField ID="cfEndDate" runat="server" Caption="End date"><ex:DateField ID="EndDate" runat="server" Enabled="false" /></ex:CardField>
        </ex:CardSection>
    </ex:CardColumn></ex:CardRow>
    <ex:CardRow ID="crUpdate" runat="server"><ex:CardColumn ID="ccUpdate" runat="server">
        <ex:CardSection ID="csUpdate" runat="server" Caption="New licence">
            <ex:CardField ID="cfLicense" runat="server" Caption="Licence key"><ex:MemoField ID="NewLicense" runat="server" /></ex:CardField>
        </ex:CardSection>
    </ex:CardColumn></ex:CardRow>
</ex:CardControl>
</form>
</body>
</html>
