Imports Exact.Data
Imports Exact.Repository

''' <summary>
''' EasyScript on the host page HostItem.aspx of the started site. No licence is valid, so the page shows only
''' the first section it may show, in demo mode.
''' </summary>
<Collection("Site")>
Public Class EasyScriptTests
    ''' <summary>
    ''' Uses the site's own database rather than a fresh one, because the pages under test read it
    ''' over HTTP, so what a test writes here is what the started site shows.
    ''' </summary>
    Private ReadOnly env As Exact.Core.Environment = SiteClient.SiteEnvironment()

    ''' <summary>
    ''' xUnit builds a new instance for every test, so this runs before each one; the update has no
    ''' WHERE clause and turns off all sections left on the shared database.
    ''' </summary>
    Public Sub New()
        ' Only the sections a test makes are enabled.
        Dim update As New UpdateBuilder(env.Connection)
        update.Table = "BribeNoSections"
        update.AppendSetValue("Enabled", False)
        env.Connection.Exec(update)
    End Sub

    ''' <summary>
    ''' Puts the section on the host page through SectionRulesTests.NewSection, with the script
    ''' argument moved ahead of the type.
    ''' </summary>
    Private Function NewSection(caption As String, script As String, Optional sectionType As String = "S", Optional parentID As String = Nothing) As BusinessComponent
        Return SectionRulesTests.NewSection(env, caption, sectionType, script, parentID)
    End Function

    ''' <summary>
    ''' Makes a new client per call, so each request carries only the chosen user's cookie; item 1
    ''' is the record that SetCode changes.
    ''' </summary>
    Private Shared Function Show(Optional user As String = "admin", Optional item As Integer = 1) As String
        Return New SiteClient(user).Get("HostItem.aspx?ItemID=" & item)
    End Function

    ''' <summary>
    ''' Exec binds parameter 1 of the WHERE on ID to HostPageID, so only the host page's row
    ''' changes.
    ''' </summary>
    Private Sub SetPage(column As String, row As String)
        Dim update As New UpdateBuilder(env.Connection)
        update.Table = "BribeNoSupportedPages"
        update.AppendSetValue("DefaultColumn", column)
        update.AppendSetValue("DefaultRow", row)
        update.AppendWhereParameter("ID", 1)
        env.Connection.Exec(update, SectionRulesTests.HostPageID)
    End Sub

    ''' <summary>
    ''' Sets the Code of host item 1, the record Show() opens by default.
    ''' </summary>
    Private Sub SetCode(code As String)
        Dim update As New UpdateBuilder(env.Connection)
        update.Table = "HostItems"
        update.AppendSetValue("Code", code)
        update.AppendWhereParameter("ID", 1)
        env.Connection.Exec(update, 1)
    End Sub

    <Fact>
    Public Sub ScriptSectionShowsInTheDefaultColumnWithTheRecordFilledIn()
        ' The script has markup, single- and double-quoted strings and a placeholder with no
        ' matching property, so one page checks both encodings and the empty result for an unknown
        ' name.
        NewSection("A script", "<p id=""k"">{{KeyValue}}</p><p>{{Code}}</p><script>var d = '{{Description}}'; var c = ""{{Code}}""; var a = ""{{Amount}}""; var on = {{Active}}; var o = {{OwnerID}}; var x = '{{NoSuchProperty}}';</script>")
        NewSection("B script", "second")
        Dim html As String
        Try
            ' The new code holds <, >, double quotes and a backslash; the Finally block puts the
            ' plain value back so later tests see the record unchanged.
            SetCode("<A-100> ""oak"" \1")
            html = Show()
        Finally
            SetCode("A-100")
        End Try
        ' Line feeds are dropped because "." in the pattern does not match a line feed without the
        ' Singleline option.
        Assert.Matches("<div id=""ccMain"" class=""cardcolumn"">.*<fieldset id=""cs[0-9a-f]{32}"" class=""cardsection""><legend>DEMO MODUS - A script - DEMO MODUS</legend>.*</div>\s*</div>", html.Replace(vbLf, ""))
        ' A value is HTML-encoded in markup and string-encoded between quotes.
        Assert.Contains("<p id=""k"">1</p><p>&lt;A-100&gt; &quot;oak&quot; \1</p><script>var d = 'O\u0027Brien\u0027s desk'; var c = ""\u003cA-100\u003e \""oak\"" \\1""; var a = ""1,234.50""; var on = 1; var o = {1b4e28ba-2fa1-11d2-883f-0016d3cca427}; var x = '';</script>", html)
        ' Demo mode shows the first section only.
        Assert.DoesNotContain("B script", html)
    End Sub

    <Fact>
    Public Sub TabPageComesFirstWithItsSectionsAsTabs()
        ' By caption, "Z tabs" sorts after "A script", so the tab page taking the single demo slot
        ' shows it is placed before plain sections.
        NewSection("A script", "plain")
        ' Type "T" with no script: the tab page's content comes from its child section.
        Dim tab = NewSection("Z tabs", Nothing, "T")
        NewSection("Tab one", "<b>one</b>", parentID:=tab.Prop("ID").Value)
        Dim html = Show()
        Assert.Contains("class=""tabstrip""", html)
        Assert.Contains(">DEMO MODUS - Tab one - DEMO MODUS</a>", html)
        Assert.Contains("<b>one</b>", html)
        Assert.DoesNotContain("A script", html)
    End Sub

    <Fact>
    Public Sub RolesCriteriaAndTranslatedCaptions()
        Dim section = NewSection("Sales only", "sales")
        section.Prop("RoleIDs").Value = "1"
        section.Prop("CaptionXML").Value = "<?xml version=""1.0""?><ArrayOfSectionCaption><SectionCaption><LanguageCode>NL</LanguageCode><Description>Alleen verkoop</Description></SectionCaption></ArrayOfSectionCaption>"
        section.Update()
        ' Role 1 hides the section from admin but shows it to user, and user gets the NL caption
        ' from CaptionXML.
        Assert.DoesNotContain("sales", Show("admin"))
        Assert.Contains("DEMO MODUS - Alleen verkoop - DEMO MODUS", Show("user"))

        ' Drops the role filter and sets a criteria expression instead; the two asserts show item
        ' 1 meets it and item 2 does not.
        section.Prop("RoleIDs").Value = Nothing
        section.Prop("Criteria").Value = "Active = 1"
        section.Update()
        Assert.Contains("DEMO MODUS - Sales only - DEMO MODUS", Show("admin", 1))
        Assert.DoesNotContain("Sales only", Show("admin", 2))
    End Sub

    <Fact>
    Public Sub MissingColumnIsLoggedAndARowTakesItsFirstColumn()
        NewSection("A script", "plain")
        Try
            ' The page has no column with this id, so the section is not rendered and a message
            ' naming the column goes to ErrorLog.
            SetPage("ccMissing", "crMain")
            Assert.DoesNotContain("A script", Show())
            Dim qb As New QueryBuilder(env.Connection)
            qb.Select = "count(*)"
            qb.From = "ErrorLog"
            qb.AppendWhere("Message", "ccMissing not found.")
            ' The scalar count comes back as a Long, so it is compared with 0L.
            Assert.NotEqual(0L, env.Connection.Query(qb, Nothing, EDLQueryOptions.ExecuteScalar))
            ' Both Nothing and the empty string make the row fall back to its first column.
            SetPage(Nothing, "crMain")
            Assert.Contains("DEMO MODUS - A script - DEMO MODUS", Show())
            SetPage("", "crMain")
            Assert.Contains("DEMO MODUS - A script - DEMO MODUS", Show())
        Finally
            ' Restores the host page's usual column and row even when an assert fails, because the
            ' table is shared with the other site tests.
            SetPage("ccMain", "crMain")
        End Try
        ' A page that is not supported is left as it is.
        Assert.DoesNotContain("DEMO MODUS", New SiteClient().Get("BribeNoLicense.aspx"))
    End Sub
End Class
