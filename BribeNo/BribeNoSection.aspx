<%@ Page Language="C#" AutoEventWireup="false" Inherits="BribeNo.BribeNoSection" %>
<!DOCTYPE html>
<html>
<head><title>Easy Script - Section</title><link rel="stylesheet" href="host.css" /><script src="host.js"></script>
<script>
    function ChangeActive(id) { SysSetValue('ChangeActiveID', id); SysSubmit(); }
    function MoveUpDown(direction, id) { SysSetValue('MoveDirection', direction); SysSetValue('MoveID', id); SysSubmit(); }
    function showTranslate(url) {
        SysOpenModalPopup(url, function () { location.href = 'BribeNoSection.aspx?BCAction=1&ID=' + SysGet('ID'); });
    }
    function AddWizard(mode) {
        SysOpenModalPopup('BribeNoSectionWizard.aspx?PageMode=' + mode + '&PageID=' + SysGet('PageID'), function (script) {
            if (!script) return;
            var field = document.getElementById('Script');
            field.value = field.value + (field.value ? '\n' : '') + script;
        });
    }
</script>
</head>
<body>
<form id="form1" runat="server">
<ex:InputField ID="DoTranslate" runat="server" Hidden="true" />
<ex:InputField ID="FilterEnabled" runat="server" Hidden="true" />
<ex:InputField ID="FilterTitleOperator" runat="server" Hidden="true" />
<ex:InputField ID="FilterTitle" runat="server" Hidden="true" />
<ex:InputField ID="FilterSectionType" runat="server" Hidden="true" />
<ex:InputField ID="FilterTabPage" runat="server" Hidden="true" />
<ex:InputField ID="FilterPage" runat="server" Hidden="true" />
<ex:InputField ID="FilterModified_From" runat="server" Hidden="true" />
<ex:InputField ID="FilterModified_To" runat="server" Hidden="true" />
<ex:InputField ID="MoveDirection" runat="server" Hidden="true" />
<ex:InputField ID="MoveID" runat="server" Hidden="true" />
<ex:InputField ID="ChangeActiveID" runat="server" Hidden="true" />
<ex:BCDataSource ID="bc" runat="server" BusinessComponent="BribeNoSections" />
<ex:CardControl ID="Card" runat="server">
    <ex:Header ID="hdr" runat="server" />
    <ex:HeaderProperties ID="hdrProps" runat="server" />
    <ex:ButtonBar ID="Buttons" runat="server">
        <ex:Button ID="btnSave" runat="server" Caption="Save" Action="Save" />
        <ex:Button ID="btnSaveNew" runat="server" Caption="Save + New" Action="SaveAndNew" />
        <ex:Button ID="btnDelete" runat="server" Caption="Delete" Action="Delete" OnClientClick="if (!confirm('Delete?')) return; " />
        <ex:Button ID="btnClose" runat="server" Caption="Close" />
    </ex:ButtonBar>
    <ex:BCErrorMessages ID="errMsg" runat="server" />
    <ex:CardRow ID="cr" runat="server"><ex:CardColumn ID="cc" runat="server">
        <ex:CardSection ID="csPage" runat="server" Caption="Page">
            <ex:CardField ID="cfPage" runat="server" Caption="Page"><ex:ComboBox ID="PageID" runat="server" AutoPostBack="true" /></ex:CardField>
        </ex:CardSection>
        <ex:CardSection ID="csTitle" runat="server" Caption="Section">
            <ex:CardField ID="cfTitle" runat="server" Caption="Title"><ex:InputField ID="Caption" runat="server" /></ex:CardField>
            <ex:CardField ID="cfCaptionID" runat="server" Caption="Title term ID"><ex:InputField ID="CaptionID" runat="server" Size="8" /></ex:CardField>
            <ex:CardField ID="cfTitleTranslated" runat="server" Caption="Translate">
                <a href="#" onclick="SysSetValue('DoTranslate', 1); SysSetValue('SysAction', 'Save'); SysSubmit(); return false;"><ex:Image ID="imgTerm" runat="server" Src="images/term.svg" Caption="Save and translate the title" /></a>
                <ex:Image ID="imgTranslated" runat="server" Src="images/check.svg" Caption="Translated" Visible="false" />
            </ex:CardField>
            <ex:CardField ID="cfSectionType" runat="server" Caption="Type">
                <ex:ComboBox ID="SectionType" runat="server" AutoPostBack="true" ListValues="select DatabaseChar, Description, TermID from DDtests where TableName = 'BribeNoSections' and FieldName = 'SectionType' order by DatabaseChar" />
            </ex:CardField>
            <ex:CardField ID="cfShowCaption" runat="server" Caption="Show title"><ex:CheckBox ID="ShowCaption" runat="server" /></ex:CardField>
            <ex:CardField ID="cfEnabled" runat="server" Caption="Enabled"><ex:CheckBox ID="Enabled" runat="server" /></ex:CardField>
            <ex:CardField ID="cfDescription" runat="server" Caption="Description"><ex:MemoField ID="Description" runat="server" Rows="2" /></ex:CardField>
            <ex:CardField ID="cfRoleIDs" runat="server" Caption="Roles"><ex:BrowseField ID="RoleIDs" runat="server" Multiple="true" ListValues="select ID, Description from Roles order by Description" /></ex:CardField>
            <ex:CardField ID="cfParentSectionID" runat="server" Caption="Tab page"><ex:ComboBox ID="ParentSectionID" runat="server" /></ex:CardField>
        </ex:CardSection>
        <ex:CardSection ID="csScript" runat="server" Caption="Script">
            <ex:CardField ID="cfScript" runat="server" ShowLabel="false"><ex:MemoField ID="Script" runat="server" Rows="12" /></ex:CardField>
            <ex:Button ID="btnAddEasyList" runat="server" Caption="Add" CaptionSuffix=": Easy List" OnClientClick="AddWizard(1);" />
            <ex:Button ID="btnAddButtons" runat="server" Caption="Add" CaptionSuffix=": Buttons" OnClientClick="AddWizard(2);" />
            <ex:Button ID="btnAddMonitor" runat="server" Caption="Add" CaptionSuffix=": Monitor" OnClientClick="AddWizard(3);" />
            <ex:Button ID="btnAddMonitorReplace" runat="server" Caption="Add" OnClientClick="AddWizard(4);" />
        </ex:CardSection>
        <ex:CardSection ID="csCriteria" runat="server" Caption="Criteria">
            <ex:CardField ID="cfCriteria" runat="server" Caption="Where"><ex:MemoField ID="Criteria" runat="server" Rows="3" /></ex:CardField>
            <ex:CardField ID="cfTableName" runat="server" Caption="Table"><ex:InputField ID="PageTableName" runat="server" Enabled="false" /></ex:CardField>
        </ex:CardSection>
        <ex:CardListView ID="csSections" runat="server" Caption="Sections">
            <ex:ListView ID="List" runat="server" OnQuery="List_OnQuery" OnGetData="List_OnGetData">
                <ex:ListViewColumn ID="colCaption" runat="server" Caption="Title" Sortable="false" />
                <ex:ListViewColumn ID="colEnabled" runat="server" Caption="Enabled" Sortable="false" />
                <ex:ListViewColumn ID="colUp" runat="server" Caption="Up" Sortable="false" />
                <ex:ListViewColumn ID="colDown" runat="server" Caption="Down" Sortable="false" />
            </ex:ListView>
            <ex:BCErrorMessages ID="errNoDataFound" runat="server" />
        </ex:CardListView>
    </ex:CardColumn></ex:CardRow>
</ex:CardControl>
</form>
</body>
</html>
