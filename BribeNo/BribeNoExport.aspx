<%@ Page Language="C#" AutoEventWireup="false" Inherits="BribeNo.BribeNoExport" %>
<!DOCTYPE html>
<html>
<head><title>Easy Script - Export</title><style id="ExactCSS" runat="server">@import url(host.css);</style><script src="host.js"></script></head>
<body>
<form id="form1" runat="server">
<ex:InputField ID="DoExport" runat="server" Hidden="true" />
<ex:InputField ID="ExportID" runat="server" Hidden="true" />
<ex:CardControl ID="Card" runat="server">
    <ex:Header ID="hdr" runat="server" Caption="Easy Script - Export" />
    <ex:HeaderButton ID="hbFavorite" runat="server" />
    <ex:HeaderProperties ID="hdrProps" runat="server" />
    <ex:ButtonBar ID="Buttons" runat="server">
        <ex:Button ID="btnRefresh" runat="server" Caption="Refresh" OnClientClick="SysSubmit();" />
        <ex:Button ID="btnExport" runat="server" Caption="Export" OnClientClick="SysSetValue('DoExport', 1); SysSubmit();" />
        <ex:Button ID="btnClose" runat="server" Caption="Close" navigateURL="BribeNoSections.aspx" />
    </ex:ButtonBar>
    <ex:BCErrorMessages ID="errmsg" runat="server" />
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
                <ex:CardField ID="cfFilterTabPage" runat="server" Caption="Tab page"><ex:ComboBox ID="FilterTabPage" runat="server" ListValues="select ID, Caption, CaptionID from BribeNoSections where SectionType = 'T' order by Caption" /></ex:CardField>
                <ex:CardField ID="cfFilterPage" runat="server" Caption="Page"><ex:ComboBox ID="FilterPage" runat="server" AutoPostBack="true" /></ex:CardField>
            </ex:CardSection>
        </ex:CardColumn>
    </ex:CardRow>
    <ex:CardRow ID="crData" runat="server"><ex:CardColumn ID="ccData" runat="server">
        <ex:CardListView ID="clvData" runat="server">
            <ex:ListView ID="List" runat="server" OnQuery="List_OnQuery" OnGetData="List_OnGetData">
                <ex:ListViewCheckBoxColumn ID="cCheck" runat="server" />
                <ex:ListViewColumn ID="colCaption" runat="server" Caption="Title" />
                <ex:ListViewColumn ID="colDescription" runat="server" Caption="Description" />
                <ex:ListViewColumn ID="colType" runat="server" Caption="Type" Sortable="false" />
                <ex:ListViewColumn ID="colParent" runat="server" Caption="Tab page" Sortable="false" />
                <ex:ListViewColumn ID="colPage" runat="server" Caption="Page" />
                <ex:ListViewColumn ID="colIsMaint" runat="server" Caption="Edit page" />
                <ex:ListViewColumn ID="colEnabled" runat="server" Caption="Enabled" />
                <ex:ListViewColumn ID="Listviewcolumn1" runat="server" Caption="Created" Sortable="false" />
                <ex:ListViewColumn ID="Listviewcolumn2" runat="server" Caption="Modified" Sortable="false" />
            </ex:ListView>
            <ex:BCErrorMessages ID="errNoDataFound" runat="server" />
        </ex:CardListView>
    </ex:CardColumn></ex:CardRow>
</ex:CardControl>
</form>
</body>
</html>
