Imports Exact.Data
Imports Exact.Repository

''' <summary>
''' The list, section, title and licence pages, used over HTTP on the started site.
''' </summary>
<Collection("Site")>
Public Class SitePagesTests
    ''' <summary>
    ''' Uses the site's database to make sections directly and to read what the pages stored.
    ''' </summary>
    Private ReadOnly env As Exact.Core.Environment = SiteClient.SiteEnvironment()
    ''' <summary>
    ''' One admin client per test instance keeps its cookies and last page across the test's
    ''' requests.
    ''' </summary>
    Private ReadOnly admin As New SiteClient()

    Private Function NewSection(sectionType As String, Optional script As String = "<b>x</b>", Optional parentID As String = Nothing) As BusinessComponent
        ' "T" plus a new Guid makes the caption unique on the shared database, so a test finds its
        ' own row among other tests' sections.
        Return SectionRulesTests.NewSection(env, "T" & Guid.NewGuid().ToString("N"), sectionType, script, parentID)
    End Function

    Private Function Stored(id As Object, column As String) As Object
        Return SectionRulesTests.Stored(env, id, column)
    End Function

    ''' <summary>
    ''' Pairs are a name followed by its value; an odd count reads past the end of the array, and a
    ''' repeated name keeps its last value.
    ''' </summary>
    Public Shared Function Form(ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 1 Step 2
            result(pairs(i)) = pairs(i + 1)
        Next
        Return result
    End Function

    <Fact>
    Public Sub ListShowsSectionsWithTheDemoLicenceAndFilters()
        Dim bc = NewSection("S")
        Dim caption = ">" & CStr(bc.Prop("Caption").Value) & "</a>"
        ' The caption is matched as link text (">" and "</a>"), so it counts only where it appears
        ' as a list entry.
        Assert.Contains(caption, admin.Get("BribeNoSections.aspx"))
        Assert.Contains("Demo licence", admin.Html)
        ' Submit reposts the filter fields the page rendered, so a filter set here stays on until
        ' a later Submit posts it empty.
        admin.Submit(Form("FilterTitle", CStr(bc.Prop("Caption").Value), "FilterTitleOperator", "0"))
        Assert.Contains(caption, admin.Html)
        ' Enabled filter "0" hides the new section, which is enabled.
        admin.Submit(Form("FilterEnabled", "0"))
        Assert.DoesNotContain(caption, admin.Html)
        ' Clears FilterEnabled in the same post that sets type "T"; the section is type "S", so it
        ' stays hidden.
        admin.Submit(Form("FilterEnabled", "", "FilterSectionType", "T"))
        Assert.DoesNotContain(caption, admin.Html)
        ' A modified-from date of today includes the section just made.
        admin.Submit(Form("FilterSectionType", "", "FilterModified_From", Date.Today.ToString("yyyy-MM-dd")))
        Assert.Contains(caption, admin.Html)
        ' With the from-date cleared, a to-date of yesterday excludes the section.
        admin.Submit(Form("FilterModified_From", "", "FilterModified_To", Date.Today.AddDays(-1).ToString("yyyy-MM-dd")))
        Assert.DoesNotContain(caption, admin.Html)
        ' When nothing matches, the page shows "No data found.".
        admin.Submit(Form("FilterTitle", "no such title", "FilterTitleOperator", "2"))
        Assert.Contains("No data found.", admin.Html)
        Assert.DoesNotContain(caption, admin.Html)
    End Sub

    <Fact>
    Public Sub ListSortsByTheClickedColumn()
        Dim a = NewSection("S"), b = NewSection("S")
        ' The captions are random, so the expected order is worked out with an ordinal comparison.
        Dim first = If(String.CompareOrdinal(CStr(a.Prop("Caption").Value), CStr(b.Prop("Caption").Value)) < 0, a, b)
        Dim last = If(first Is a, b, a)
        admin.Get("BribeNoSections.aspx")
        ' An empty List_SortDesc sorts ascending and "1" sorts descending, as the two index checks
        ' show.
        admin.Submit(Form("List_Sort", "colCaption", "List_SortDesc", ""))
        Assert.True(admin.Html.IndexOf(CStr(first.Prop("Caption").Value)) < admin.Html.IndexOf(CStr(last.Prop("Caption").Value)))
        admin.Submit(Form("List_Sort", "colCaption", "List_SortDesc", "1"))
        Assert.True(admin.Html.IndexOf(CStr(first.Prop("Caption").Value)) > admin.Html.IndexOf(CStr(last.Prop("Caption").Value)))
    End Sub

    <Fact>
    Public Sub EnabledToggleFlipsTheStoredValueOnce()
        Dim bc = NewSection("S")
        admin.Get("BribeNoSections.aspx")
        ' ChangeState carries the ID of the section to toggle; the section starts enabled, so one
        ' post makes it False.
        admin.Submit(Form("ChangeState", CStr(bc.Prop("ID").Value)))
        Assert.Equal(False, Stored(bc.Prop("ID").Value, "Enabled"))
        ' Posting the page again sends only its rendered values, and the stored value stays False
        ' rather than flipping back.
        admin.Submit()
        Assert.Equal(False, Stored(bc.Prop("ID").Value, "Enabled"))
        ' A non-admin's click changes nothing.
        Dim user As New SiteClient("user")
        user.Get("BribeNoSections.aspx")
        ' A non-admin gets no toggle link, and a hand-made post leaves the value False.
        Assert.DoesNotContain("ChangeActiveState('", user.Html)
        user.Submit(Form("ChangeState", CStr(bc.Prop("ID").Value)))
        Assert.Equal(False, Stored(bc.Prop("ID").Value, "Enabled"))
    End Sub

    <Fact>
    Public Sub NewCarriesTheFiltersAndIsForAdminsOnly()
        Dim tab = NewSection("T", Nothing)
        admin.Get("BribeNoSections.aspx")
        admin.Submit(Form("FilterPage", SectionRulesTests.HostPageID, "FilterTabPage", CStr(tab.Prop("ID").Value)))
        ' With a page and a tab page in the filter, the New link carries both filters and presets
        ' PageID and ParentSectionID, with "&" HTML-encoded in the href.
        Assert.Contains("BribeNoSection.aspx?FilterTabPage=" & CStr(tab.Prop("ID").Value) & "&amp;FilterPage=" & SectionRulesTests.HostPageID & "&amp;BCAction=0&amp;PageID=" & SectionRulesTests.HostPageID & "&amp;ParentSectionID=" & CStr(tab.Prop("ID").Value), admin.Html)
        ' A tab page is passed on without a page, and no page passes no tab page.
        admin.Submit(Form("FilterPage", "", "FilterTabPage", CStr(tab.Prop("ID").Value)))
        Assert.Contains("&amp;ParentSectionID=" & CStr(tab.Prop("ID").Value), admin.Html)
        admin.Submit(Form("FilterPage", SectionRulesTests.HostPageID, "FilterTabPage", ""))
        ' With the tab filter cleared, no ParentSectionID remains anywhere on the page.
        Assert.DoesNotContain("ParentSectionID", admin.Html)
        ' A non-admin gets no New button.
        Assert.DoesNotContain("id=""btnNew""", New SiteClient("user").Get("BribeNoSections.aspx"))
    End Sub

    <Fact>
    Public Sub SectionPageSavesANewSectionAndRefusesOneWithoutScript()
        admin.Get("BribeNoSection.aspx?BCAction=0&PageID=" & SectionRulesTests.HostPageID)
        Dim caption = "New " & Guid.NewGuid().ToString("N")
        ' This first save has no Script, so it is refused; RoleIDs "1" is posted here and not
        ' again.
        admin.Submit(Form("Caption", caption, "SysAction", "Save", "RoleIDs", "1"))
        Assert.Contains("Mandatory:Script", admin.Html)
        Dim qb As New QueryBuilder(env.Connection)
        qb.Select = "ID, RoleIDs"
        qb.From = "BribeNoSections"
        qb.AppendWhereParameter("Caption", 1)
        ' Assert.Null shows the refused save wrote no row with this caption.
        Assert.Null(env.Connection.Query(qb, caption))
        ' Posts only Script and the action; Caption and RoleIDs come from the fields the refused
        ' page rendered again, so the checks below fail if the page loses them.
        admin.Submit(Form("Script", "<i>hello</i>", "SysAction", "Save", "DoTranslate", "1"))
        Dim row = env.Connection.Query(qb, caption, EDLQueryOptions.SingleRecord)
        ' row(0) is the new ID and row(1) its RoleIDs; with DoTranslate set, the saved page opens
        ' the title page for that ID.
        Assert.Contains("showTranslate('BribeNoSectionTitle.aspx?SectionID=" & CStr(row(0)) & "');", admin.Html)
        Assert.Equal("1", row(1))
        Assert.Contains("Section: " & caption, admin.Html)
        ' Saved, the page goes on with the record; Close leads back to the list.
        Assert.Contains("id=""ID"" name=""ID"" value=""" & CStr(row(0)) & """", admin.Html)
    End Sub

    <Fact>
    Public Sub TabPageWithSectionsCannotBeDeletedAndOrdersThem()
        ' The tab page is made as a user does: page, then type (both post back), title, Save.
        admin.Get("BribeNoSection.aspx?BCAction=0")
        ' Each post sends the current page's fields, so the page chosen here is carried into the
        ' type post and the save.
        admin.Submit(Form("PageID", SectionRulesTests.HostPageID))
        admin.Submit(Form("SectionType", "T"))
        ' The page must render again after the type change rather than fail.
        Assert.Equal(200, admin.StatusCode)
        admin.Submit(Form("Caption", "Tabs " & Guid.NewGuid().ToString("N"), "SysAction", "Save"))
        ' Reads the new record's ID from the hidden ID field of the saved page.
        Dim tabID = Text.RegularExpressions.Regex.Match(admin.Html, "id=""ID"" name=""ID"" value=""([^""]+)""").Groups(1).Value
        Assert.Equal("T", Stored(tabID, "SectionType"))
        Dim a = NewSection("S", parentID:=tabID)
        Dim b = NewSection("S", parentID:=tabID)
        admin.Get("BribeNoSection.aspx?BCAction=1&ID=" & tabID)
        ' The Delete button is rendered disabled because the tab page now has two sections; the
        ' quotes in its onclick are encoded as &#39;.
        Assert.Contains("id=""btnDelete"" class=""exButton"" onclick=""if (!confirm(&#39;Delete?&#39;)) return; SysSetValue(&#39;SysAction&#39;, &#39;Delete&#39;); SysSubmit();"" disabled", admin.Html)
        ' B was saved second (2); moving it up makes it 1, and the list shows it above A.
        admin.Submit(Form("MoveDirection", "U", "MoveID", CStr(b.Prop("ID").Value)))
        Assert.Equal(1L, Stored(b.Prop("ID").Value, "DisplayOrder"))
        Assert.True(admin.Html.IndexOf(CStr(b.Prop("Caption").Value)) < admin.Html.IndexOf(CStr(a.Prop("Caption").Value)))
        ' ChangeActiveID turns off the named child; A started enabled.
        admin.Submit(Form("ChangeActiveID", CStr(a.Prop("ID").Value)))
        Assert.Equal(False, Stored(a.Prop("ID").Value, "Enabled"))
    End Sub

    <Fact>
    Public Sub NonAdminSeesASectionReadOnlyAndCannotMakeOne()
        Dim bc = NewSection("S")
        Dim user As New SiteClient("user")
        ' A non-admin may open an existing section and gets 200, no Save button and a disabled
        ' Script field.
        user.Get("BribeNoSection.aspx?BCAction=1&ID=" & CStr(bc.Prop("ID").Value))
        Assert.Equal(200, user.StatusCode)
        Assert.DoesNotContain("id=""btnSave""", user.Html)
        Assert.Contains("id=""Script"" name=""Script"" disabled", user.Html)
        ' BCAction=0, a new record, is refused with 403.
        user.Get("BribeNoSection.aspx?BCAction=0")
        Assert.Equal(403, user.StatusCode)
    End Sub

    <Fact>
    Public Sub TitleIsTranslatedAndTheTranslationsRemoved()
        Dim bc = NewSection("S")
        Dim id = CStr(bc.Prop("ID").Value)
        admin.Get("BribeNoSectionTitle.aspx?SectionID=" & id)
        ' Posts the main title and two translations at once; the NL text goes to CaptionXML and
        ' the main title to Caption.
        admin.Submit(Form("Caption", "Notes", "txtLanguageNL", "Notities", "txtLanguageDE", "Notizen"))
        Dim xml = CStr(Stored(id, "CaptionXML"))
        Assert.Contains("<LanguageCode>NL</LanguageCode>", xml)
        Assert.Contains("<Description>Notities</Description>", xml)
        Assert.Equal("Notes", Stored(id, "Caption"))
        admin.Get("BribeNoSectionTitle.aspx?SectionID=" & id)
        ' Reopening the page reads the stored translations back into their fields.
        Assert.Contains("value=""Notizen""", admin.Html)
        admin.Submit(Form("Caption", ""))
        ' An empty main title is refused.
        Assert.Contains("Mandatory: Title", admin.Html)
        admin.Get("BribeNoSectionTitle.aspx?SectionID=" & id)
        ' RemoveTranslation clears CaptionXML to NULL.
        admin.Submit(Form("RemoveTranslation", "1"))
        Assert.Null(Stored(id, "CaptionXML"))
        ' Translations saved before the user's language was installed: the title starts from the main title.
        bc.Prop("CaptionXML").Value = "<?xml version=""1.0""?><ArrayOfSectionCaption><SectionCaption><LanguageCode>NL</LanguageCode><Description>Notities</Description></SectionCaption></ArrayOfSectionCaption>"
        bc.Update()
        admin.Get("BribeNoSectionTitle.aspx?SectionID=" & id)
        ' The XML holds only NL, and the title field shows the stored Caption.
        Assert.Contains("name=""Caption"" value=""" & CStr(Stored(id, "Caption")) & """", admin.Html)
    End Sub

    <Fact>
    Public Sub TitlePageNeedsAKnownSection()
        ' Without a SectionID, or with a Guid that no section has, the page answers 403.
        admin.Get("BribeNoSectionTitle.aspx")
        Assert.Equal(403, admin.StatusCode)
        admin.Get("BribeNoSectionTitle.aspx?SectionID=" & Guid.NewGuid().ToString())
        Assert.Equal(403, admin.StatusCode)
    End Sub

    <Fact>
    Public Sub LicencePageShowsTheHostLicenceAndRefusesAKey()
        admin.Get("BribeNoLicense.aspx")
        ' The page shows a version line and the host's licence value in a field.
        Assert.Contains("<b>Version:</b> 1.0.0.0", admin.Html)
        Assert.Contains("value=""100200""", admin.Html)
        ' A malformed key gets a refusal message, and nothing is stored in the device setting.
        admin.Submit(Form("NewLicense", "not a key"))
        Assert.Contains("Please contact your Exact reseller or ObbeRen BV", admin.Html)
        Assert.Null(env.Setting(Exact.Core.SettingType.Device, "BribeNolic", Nothing))
        Dim user As New SiteClient("user")
        ' The licence page is for admins only.
        user.Get("BribeNoLicense.aspx")
        Assert.Equal(403, user.StatusCode)
    End Sub
End Class
