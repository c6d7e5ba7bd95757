Imports System.Xml.Serialization
Imports BribeNo.General
Imports Exact.Data
Imports Exact.Repository

''' <summary>
''' The wizard, export and import pages, used over HTTP on the started site.
''' </summary>
<Collection("Site")>
Public Class WizardExportImportTests
    Private ReadOnly env As Exact.Core.Environment = SiteClient.SiteEnvironment()
    Private ReadOnly admin As New SiteClient()

    ''' <summary>
    ''' The wizard answers only with Modal=1, a PageMode and a PageID (see
    ''' WizardIsOnlyOpenedAsAModalWithModeAndPage); each test picks the mode.
    ''' </summary>
    Private Function Wizard(mode As Integer) As String
        Return admin.Get($"BribeNoSectionWizard.aspx?Modal=1&PageMode={mode}&PageID={SectionRulesTests.HostPageID}")
    End Function

    Private Function NewSection(sectionType As String, Optional script As String = "<b>x</b>", Optional parentID As String = Nothing) As BusinessComponent
        Return SectionRulesTests.NewSection(env, "T" & Guid.NewGuid().ToString("N"), sectionType, script, parentID)
    End Function

    ''' <summary>
    ''' A non-Nothing ID shows the row exists.
    ''' </summary>
    Private Function Exists(id As Object) As Boolean
        Return SectionRulesTests.Stored(env, id, "ID") IsNot Nothing
    End Function

    ''' <summary>
    ''' Deletes through the business component, so its delete rules run as they do on the section
    ''' page.
    ''' </summary>
    Private Sub Delete(bc As BusinessComponent)
        Dim d As New BusinessComponent(env, "BribeNoSections")
        d.Edit(bc.Prop("ID").Value)
        d.Delete()
    End Sub

    ''' <summary>
    ''' Serializes with the list's runtime type, List(Of EasySection), the same type the export is
    ''' read back as.
    ''' </summary>
    Private Shared Function ToXml(sections As List(Of EasySection)) As String
        Using w As New IO.StringWriter()
            Call New XmlSerializer(sections.GetType()).Serialize(w, sections)
            Return w.ToString()
        End Using
    End Function

    <Fact>
    Public Sub EasyListScriptHasAParameterPerPlaceholder()
        Wizard(1)
        ' Generate with no list chosen is refused and returns no script.
        admin.Submit(SitePagesTests.Form("Generate", "1"))
        Assert.Contains("Mandatory: East List", admin.Html)
        Assert.DoesNotContain("returnValue", admin.Html)
        admin.Submit(SitePagesTests.Form("Generate", "1", "bfEasyList", "1", "EasyListType", "1"))
        Assert.Contains("window.parent.returnValue = '", admin.Html)
        Assert.Contains("var P1 = \'{{KeyValue}}\';", admin.Html)
        Assert.Contains("var P2 = \'\'; // TODO check parameter", admin.Html)
        Assert.Contains("&P1=\' + P1 + \'&P2=\' + P2;", admin.Html)
        Assert.Contains("iframeEL1", admin.Html)
    End Sub

    <Fact>
    Public Sub ButtonsNeedATitledRowWithAnAction()
        Wizard(2)
        admin.Submit(SitePagesTests.Form("Generate", "1"))
        Assert.Contains("Mandatory: Buttons", admin.Html)
        ' AddLine keeps the typed first row and adds a second.
        admin.Submit(SitePagesTests.Form("AddLine", "1", "txtButtonTitle1", "Open"))
        Assert.Contains("id=""txtButtonTitle2""", admin.Html)
        ' A titled row with no URL or script is refused.
        admin.Submit(SitePagesTests.Form("Generate", "1"))
        Assert.Contains("Mandatory: URL/JavaScript", admin.Html)
        ' DeleteLineID removes row 1 along with its title.
        admin.Submit(SitePagesTests.Form("DeleteLineID", "1"))
        Assert.DoesNotContain("value=""Open""", admin.Html)
        ' Alignment 2 gives float: right; the URL goes into SysButton in the onclick, with its
        ' quotes escaped for the enclosing string.
        admin.Submit(SitePagesTests.Form("Generate", "1", "txtButtonTitle1", "Go", "txtButtonURL1", "HostItem.aspx?ItemID={{KeyValue}}", "ButtonsAlignment", "2"))
        Assert.Contains("onclick=\""SysButton(event, \'HostItem.aspx?ItemID={{KeyValue}}\');\""", admin.Html)
        Assert.Contains("float: right", admin.Html)
    End Sub

    <Fact>
    Public Sub MonitorAddAndReplace()
        Wizard(3)
        ' Mode 3 generates without any input and puts in a sample item, cmiTest1.
        admin.Submit(SitePagesTests.Form("Generate", "1"))
        Assert.Contains("id=\""cmiTest1\""", admin.Html)
        Wizard(4)
        ' Mode 4 with an item ID but no title is refused; once a title is given, the script
        ' replaces the item's span text.
        admin.Submit(SitePagesTests.Form("Generate", "1", "txtMonitorID1", "cmiX"))
        Assert.Contains("Mandatory: Monitor Items", admin.Html)
        admin.Submit(SitePagesTests.Form("Generate", "1", "txtMonitorID1", "cmiX", "txtMonitorTitle1", "Hours"))
        Assert.Contains("$(\'#cmiX\').find(\'span\').html(\'Hours\');", admin.Html)
    End Sub

    <Fact>
    Public Sub WizardIsOnlyOpenedAsAModalWithModeAndPage()
        ' Leaving out Modal, PageMode or PageID in turn gives 403 each time.
        admin.Get($"BribeNoSectionWizard.aspx?PageMode=1&PageID={SectionRulesTests.HostPageID}")
        Assert.Equal(403, admin.StatusCode)
        admin.Get($"BribeNoSectionWizard.aspx?Modal=1&PageID={SectionRulesTests.HostPageID}")
        Assert.Equal(403, admin.StatusCode)
        admin.Get("BribeNoSectionWizard.aspx?Modal=1&PageMode=1")
        Assert.Equal(403, admin.StatusCode)
    End Sub

    <Fact>
    Public Sub ExportSendsTheTickedSectionsAsAFile()
        Dim a = NewSection("S"), b = NewSection("S")
        admin.Get("BribeNoExport.aspx")
        ' With nothing ticked, the page shows the message and sends no file.
        admin.Submit(SitePagesTests.Form("DoExport", "1"))
        Assert.Contains("You haven&#39;t selected anything.", admin.Html)
        admin.Get("BribeNoExport.aspx")
        ' The checkboxes are rendered unticked; adding " checked" after each ID makes FormValues
        ' post them, as ticking would.
        admin.Html = admin.Html.Replace($"value=""{a.Prop("ID").Value}""", $"value=""{a.Prop("ID").Value}"" checked").Replace($"value=""{b.Prop("ID").Value}""", $"value=""{b.Prop("ID").Value}"" checked")
        Dim xml = admin.Submit(SitePagesTests.Form("DoExport", "1"))
        Assert.Equal("attachment;filename=""EasyScript - Export.xml""", admin.Headers("Content-Disposition"))
        Dim sections = CType(New XmlSerializer(GetType(List(Of EasySection))).Deserialize(New IO.StringReader(xml)), List(Of EasySection))
        ' Both lists are sorted, because only which IDs were sent is checked, not their order.
        Assert.Equal({CStr(a.Prop("ID").Value), CStr(b.Prop("ID").Value)}.OrderBy(Function(x) x), sections.Select(Function(s) s.ID.ToString()).OrderBy(Function(x) x))
        ' With a tab page chosen in the filter, only its sections are listed.
        Dim tab = NewSection("T", Nothing)
        Dim child = NewSection("S", parentID:=tab.Prop("ID").Value)
        admin.Get("BribeNoExport.aspx")
        ' Marking the tab page's option selected makes Submit post it as the filter.
        admin.Html = admin.Html.Replace($"<option value=""{tab.Prop("ID").Value}"">", $"<option value=""{tab.Prop("ID").Value}"" selected>")
        admin.Submit()
        ' Only the child's checkbox is rendered.
        Assert.Equal({CStr(child.Prop("ID").Value)}, Text.RegularExpressions.Regex.Matches(admin.Html, "name=""cCheck"" value=""([^""]+)""").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value))
    End Sub

    <Fact>
    Public Sub ExportOfOneSectionNamesTheFileAfterIt()
        Dim a = NewSection("S")
        ' The file name is taken from Description, with "/" and ":" each turned into "_" as in
        ' Settings.ReplaceIllegalFileNameChars.
        a.Prop("Description").Value = "Notes: a/b"
        a.Update()
        admin.Get("BribeNoExport.aspx?ExportID=" & CStr(a.Prop("ID").Value))
        Assert.Equal("attachment;filename=""EasyScript - Export (Notes_ a_b).xml""", admin.Headers("Content-Disposition"))
        ' Non-admins cannot open the export page.
        Assert.Equal(403, GetStatus("user", "BribeNoExport.aspx"))
    End Sub

    Private Shared Function GetStatus(user As String, page As String) As Integer
        Dim client As New SiteClient(user)
        client.Get(page)
        Return client.StatusCode
    End Function

    <Fact>
    Public Sub ImportKeepsIDsAndParentsAndMarksExistingSections()
        Dim tab = NewSection("T", Nothing)
        Dim child = NewSection("S", parentID:=tab.Prop("ID").Value)
        ' Exports each section alone and merges the lists, child first and then the tab page;
        ' deleting the child leaves one stored and one missing section for the import.
        admin.Get("BribeNoExport.aspx?ExportID=" & CStr(child.Prop("ID").Value))
        Dim childXml = admin.Html
        Dim sections = CType(New XmlSerializer(GetType(List(Of EasySection))).Deserialize(New IO.StringReader(childXml)), List(Of EasySection))
        admin.Get("BribeNoExport.aspx?ExportID=" & CStr(tab.Prop("ID").Value))
        sections.AddRange(CType(New XmlSerializer(GetType(List(Of EasySection))).Deserialize(New IO.StringReader(admin.Html)), List(Of EasySection)))
        Delete(child)

        admin.Get("BribeNoImport.aspx")
        ' The upload shows a preview in which the stored tab page links to its record and the
        ' deleted child is ticked for import.
        admin.Upload("FileAttachment", ToXml(sections))
        Assert.Contains($"BribeNoSection.aspx?BCAction=1&amp;ID={tab.Prop("ID").Value}", admin.Html)
        Assert.Contains($"name=""cCheck"" value=""{child.Prop("ID").Value}"" checked", admin.Html)
        ' Posting the preview as rendered imports the ticked child.
        admin.Submit()
        Assert.Contains("All data imported successfully", admin.Html)
        Assert.True(Exists(child.Prop("ID").Value))
        Dim bc As New BusinessComponent(env, "BribeNoSections")
        bc.Edit(child.Prop("ID").Value)
        ' The child comes back with its own ID and its parent pointing at the tab page.
        Assert.Equal(tab.Prop("ID").Value, bc.Prop("ParentSectionID").Value)
    End Sub

    <Fact>
    Public Sub ImportNamesAFailingSectionAndImportsTheOthers()
        ' good has every field set, while bad lacks Script, so the section rules refuse it.
        Dim good As New EasySection With {.ID = Guid.NewGuid(), .Caption = "Good", .PageID = New Guid(SectionRulesTests.HostPageID), .Script = "<i>ok</i>", .SectionType = "S", .Enabled = True}
        Dim bad As New EasySection With {.ID = Guid.NewGuid(), .Caption = "Bad " & Guid.NewGuid().ToString("N"), .PageID = New Guid(SectionRulesTests.HostPageID), .SectionType = "S"}
        admin.Get("BribeNoImport.aspx")
        ' bad is listed first, so its failure must not stop good from being imported.
        admin.Upload("FileAttachment", ToXml(New List(Of EasySection) From {bad, good}))
        admin.Submit()
        ' The error is shown under bad's caption.
        Assert.Contains(bad.Caption & ":<br />", admin.Html)
        Assert.Contains("Mandatory:Script", admin.Html)
        Assert.True(Exists(good.ID))
        Assert.False(Exists(bad.ID))
    End Sub

    <Fact>
    Public Sub ImportRefusesNothingTickedAMalformedFileAndNonAdmins()
        Dim s As New EasySection With {.ID = Guid.NewGuid(), .Caption = "Unticked", .PageID = New Guid(SectionRulesTests.HostPageID), .Script = "x", .SectionType = "S"}
        admin.Get("BribeNoImport.aspx")
        admin.Upload("FileAttachment", ToXml(New List(Of EasySection) From {s}))
        ' Unticks all rows before posting.
        admin.Html = admin.Html.Replace(" checked />", " />")
        admin.Submit()
        Assert.Contains("You haven&#39;t selected anything.", admin.Html)
        Assert.False(Exists(s.ID))
        admin.Get("BribeNoImport.aspx")
        ' For an unclosed document, the page still answers 200 and shows the errors.
        admin.Upload("FileAttachment", "<ArrayOfEasySection><EasySection>")
        Assert.Equal(200, admin.StatusCode)
        Assert.Contains("class=""errors""", admin.Html)
        Assert.Equal(403, GetStatus("user", "BribeNoImport.aspx"))
    End Sub
End Class
