<%@ Page Language="C#" AutoEventWireup="false" Inherits="BribeNo.BribeNoSections" %>
<!DOCTYPE html>
<html>
<head><title>Easy Script - Sections</title><link rel="stylesheet" href="host.css" /><script src="host.js"></script>
<script>
    function ChangeActiveState(id) { SysSetValue('ChangeState', id); SysSubmit(); }
</script>
</head>
<body>
<form id="form1" runat="server">
<ex:InputField ID="ChangeState" runat="server" Hidden="true" />
<ex:CardControl ID="Card" runat="server">
    <ex:Header ID="hdr" runat="server" Caption="Easy Script - Sections" />
    <ex:HeaderButton ID="hbFavorite" runat="server" />
    <ex:HeaderButton ID="hbExcel" runat="server" />
    <ex:HeaderButton ID="hbPrint" runat="server" />
    <ex:ButtonBar ID="btnBar" runat="server">
        <ex:Button ID="btnRefresh" runat="server" Caption="Refresh" OnClientClick="SysSubmit();" />
        <ex:Button ID="btnNew" runat="server" Caption="New" />
        <ex:Button ID="btnClose" runat="server" Caption="Close" navigateURL="HostItem.aspx" />
    </ex:ButtonBar>
    <ex:BCErrorMessages ID="errMsg" runat="server" />
    <ex:CardRow ID="crFilter" runat="server">
        <ex:CardColumn ID="ccFilter1" runat="server">
            <ex:CardSection ID="csFilter1" runat="server" Caption="Filter">
                <ex:CardField ID="cfFilterEnabled" runat="server" Caption="Enabled">
                    <ex:ComboBox ID="FilterEnabled" runat="server"><ex:ListItem runat="server" Value="1" Caption="Yes" /><ex:ListItem runat="server" Value="0" Caption="No" /></ex:ComboBox>
                </ex:CardField>
                <ex:CardField ID="cfFilterTitle" runat="server" Caption="Title">
                    <ex:ImageButtonList ID="FilterTitleOperator" runat="server">
                        <ex:ListItem runat="server" Value="0" Caption="equal to" /><ex:ListItem runat="server" Value="1" Caption="not equal to" />
                        <ex:ListItem runat="server" Value="2" Caption="contains" /><ex:ListItem runat="server" Value="3" Caption="starts with" />
                        <ex:ListItem runat="server" Value="4" Caption="ends with" />
                    </ex:ImageButtonList>
                    <ex:InputField ID="FilterTitle" runat="server" />
                </ex:CardField>
                <ex:CardField ID="cfFilterModified" runat="server" Caption="Modified"><ex:DateRange ID="FilterModified" runat="server" /></ex:CardField>
            </ex:CardSection>
        </ex:CardColumn>
        <ex:CardColumn ID="ccFilter2" runat="server">
            <ex:CardSection ID="csFilter2" runat="server" Caption="&nbsp;">
                <ex:CardField ID="cfFilterSectionType" runat="server" Caption="Type">
                    <ex:ComboBox ID="FilterSectionType" runat="server" ListValues="select DatabaseChar, Description, TermID from DDtests where TableName = 'BribeNoSections' and FieldName = 'SectionType' order by DatabaseChar" />
                </ex:CardField>
                <ex:CardField ID="cfFilterTabPage" runat="server" Caption="Tab page"><ex:ComboBox ID="FilterTabPage" runat="server" /></ex:CardField>
                <ex:CardField ID="cfFilterPage" runat="server" Caption="Page"><ex:ComboBox ID="FilterPage" runat="server" AutoPostBack="true" /></ex:CardField>
            </ex:CardSection>
        </ex:CardColumn>
    </ex:CardRow>
    <ex:CardRow ID="crData" runat="server"><ex:CardColumn ID="ccData" runat="server">
        <ex:CardListView ID="csDefinitions" runat="server">
            <ex:ListView ID="List" runat="server" OnQuery="List_OnQuery" OnGetData="List_OnGetData">
                <ex:ListViewColumn ID="colCaption" runat="server" Caption="Title" />
                <ex:ListViewColumn ID="colDescription" runat="server" Caption="Description" />
                <ex:ListViewColumn ID="colPage" runat="server" Caption="Page" />
                <ex:ListViewColumn ID="colType" runat="server" Caption="Type" />
                <ex:ListViewColumn ID="colParent" runat="server" Caption="Tab page" />
                <ex:ListViewColumn ID="colCriteria" runat="server" Caption="Criteria" />
                <ex:ListViewColumn ID="colEnabled" runat="server" Caption="Enabled" />
                <ex:ListViewColumn ID="colModified" runat="server" Caption="Modified" />
            </ex:ListView>
            <ex:BCErrorMessages ID="errNoDataFound" runat="server" />
        </ex:CardListView>
    </ex:CardColumn></ex:CardRow>
</ex:CardControl>
</form>
</body>
</html>
