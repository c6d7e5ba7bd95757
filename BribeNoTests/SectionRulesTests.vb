Imports BribeNo.General
Imports Exact.Data
Imports Exact.Repository

''' <summary>
''' Sections saved through the host's business component BribeNoSections, which runs the ERC BribeNo.Repository.BribeNoSection.
''' </summary>
Public Class SectionRulesTests
    ''' <summary>
    ''' Every test section is put on this page; the site tests share it, and EasyScriptTests changes
    ''' its row in BribeNoSupportedPages.
    ''' </summary>
    Public Const HostPageID As String = "6f1c1d5e-0b4a-4c43-9a55-2f7d3c1e9a01"

    ''' <summary>
    ''' Each test instance gets a new database, so counts and display orders here start from an
    ''' empty table.
    ''' </summary>
    Private ReadOnly env As Exact.Core.Environment = TestDatabase.NewEnvironment()

    ''' <summary>
    ''' Update() throws InvalidOperationException when the component refuses the record (see
    ''' SectionWithoutScriptIsRefusedAndNotWritten), so a caller gets either a saved section with
    ''' its ID set or an exception.
    ''' </summary>
    Public Shared Function NewSection(env As Exact.Core.Environment, caption As String, sectionType As String, Optional script As String = "<b>x</b>", Optional parentID As String = Nothing) As BusinessComponent
        Dim bc As New BusinessComponent(env, "BribeNoSections")
        bc.AddNew()
        bc.Prop("PageID").Value = HostPageID
        bc.Prop("Caption").Value = caption
        bc.Prop("SectionType").Value = sectionType
        bc.Prop("Script").Value = script
        bc.Prop("ParentSectionID").Value = parentID
        bc.Update()
        Return bc
    End Function

    ''' <summary>A column of a stored section, or Nothing where there is no such section.</summary>
    Public Shared Function Stored(env As Exact.Core.Environment, id As Object, column As String) As Object
        ' Parameter 1 of the WHERE on ID is bound to id.ToString(), so either a Guid or a string
        ' ID works.
        Dim qb As New QueryBuilder(env.Connection)
        qb.Select = column
        qb.From = "BribeNoSections"
        qb.AppendWhereParameter("ID", 1)
        Return env.Connection.Query(qb, id.ToString(), EDLQueryOptions.ExecuteScalar)
    End Function

    Private Function Read(id As Object, column As String) As Object
        Return Stored(env, id, column)
    End Function

    <Fact>
    Public Sub SectionIsSavedWithItsDates()
        Dim bc = NewSection(env, "Notes", "S")
        ' The stored script is the default that NewSection writes.
        Assert.Equal("<b>x</b>", Read(bc.Prop("ID").Value, "Script"))
        ' The component fills both audit dates on insert, and they come back from the database as
        ' Date.
        Assert.IsType(Of Date)(Read(bc.Prop("ID").Value, "syscreated"))
        Assert.IsType(Of Date)(Read(bc.Prop("ID").Value, "sysmodified"))
    End Sub

    <Fact>
    Public Sub SectionWithoutScriptIsRefusedAndNotWritten()
        Dim bc As New BusinessComponent(env, "BribeNoSections")
        bc.AddNew()
        bc.Prop("PageID").Value = HostPageID
        bc.Prop("Caption").Value = "Empty"
        bc.Prop("SectionType").Value = "S"
        ' Update(False) reports failure through its result and Errors instead of throwing, and the
        ' single error names the missing field.
        Assert.False(bc.Update(False))
        Assert.Equal("Mandatory:Script", Assert.Single(bc.Errors))
        ' The plain Update() on the same invalid record throws instead.
        Assert.Throws(Of InvalidOperationException)(Sub() bc.Update())
        Dim qb As New QueryBuilder(env.Connection)
        qb.Select = "count(*)"
        qb.From = "BribeNoSections"
        ' The database is fresh, so a count of zero shows nothing at all was written; count(*)
        ' comes back as a Long.
        Assert.Equal(0L, env.Connection.Query(qb, Nothing, EDLQueryOptions.ExecuteScalar))
    End Sub

    <Fact>
    Public Sub TabPageWithoutScriptIsSaved()
        ' Script is required for type "S"; a tab page saved with Nothing still gets a row.
        Dim bc = NewSection(env, "Tabs", "T", Nothing)
        Assert.NotNull(Read(bc.Prop("ID").Value, "ID"))
    End Sub

    <Fact>
    Public Sub NewSectionsInATabPageAreNumberedInTurn()
        Dim tab = NewSection(env, "Tabs", "T", Nothing)
        Dim first = NewSection(env, "First", "S", parentID:=tab.Prop("ID").Value)
        Dim second = NewSection(env, "Second", "S", parentID:=tab.Prop("ID").Value)
        ' Numbering starts at 1 within the parent tab page and follows the order of saving;
        ' integers come back as Long.
        Assert.Equal(1L, Read(first.Prop("ID").Value, "DisplayOrder"))
        Assert.Equal(2L, Read(second.Prop("ID").Value, "DisplayOrder"))
    End Sub

    <Fact>
    Public Sub ChangedDisplayOrderTakesThePlaceAndTheOthersFollow()
        Dim tab = NewSection(env, "Tabs", "T", Nothing)
        Dim a = NewSection(env, "A", "S", parentID:=tab.Prop("ID").Value)
        Dim b = NewSection(env, "B", "S", parentID:=tab.Prop("ID").Value)
        Dim c = NewSection(env, "C", "S", parentID:=tab.Prop("ID").Value)
        ' Before: A 1, B 2, C 3. Giving C the value 1 puts it first and moves A and B down by one
        ' each: C 1, A 2, B 3.
        c.Prop("DisplayOrder").Value = 1
        c.Update()
        Assert.Equal(1L, Read(c.Prop("ID").Value, "DisplayOrder"))
        Assert.Equal(2L, Read(a.Prop("ID").Value, "DisplayOrder"))
        Assert.Equal(3L, Read(b.Prop("ID").Value, "DisplayOrder"))
    End Sub

    <Fact>
    Public Sub MovingToAnotherTabPageRenumbersBoth()
        Dim tab1 = NewSection(env, "Tab 1", "T", Nothing)
        Dim tab2 = NewSection(env, "Tab 2", "T", Nothing)
        Dim a = NewSection(env, "A", "S", parentID:=tab1.Prop("ID").Value)
        Dim b = NewSection(env, "B", "S", parentID:=tab1.Prop("ID").Value)
        Dim c = NewSection(env, "C", "S", parentID:=tab2.Prop("ID").Value)
        ' Before: tab 1 holds A 1 and B 2, and tab 2 holds C 1. After the move, tab 1 closes its
        ' gap (B becomes 1) and A is appended after C in tab 2 as 2.
        a.Prop("ParentSectionID").Value = tab2.Prop("ID").Value
        a.Update()
        Assert.Equal(1L, Read(b.Prop("ID").Value, "DisplayOrder"))
        Assert.Equal(1L, Read(c.Prop("ID").Value, "DisplayOrder"))
        Assert.Equal(2L, Read(a.Prop("ID").Value, "DisplayOrder"))
    End Sub

    <Fact>
    Public Sub DeletingATabPageDetachesItsSections()
        Dim tab = NewSection(env, "Tabs", "T", Nothing)
        Dim child = NewSection(env, "Child", "S", parentID:=tab.Prop("ID").Value)
        Dim bc As New BusinessComponent(env, "BribeNoSections")
        ' Deletes the tab page through a second component that loads it by its ID.
        bc.Edit(tab.Prop("ID").Value)
        bc.Delete()
        Assert.Null(Read(tab.Prop("ID").Value, "ID"))
        ' The child row stays, with its parent cleared.
        Assert.Null(Read(child.Prop("ID").Value, "ParentSectionID"))
    End Sub

    <Fact>
    Public Sub MoveUpAndDownAmongSiblings()
        Dim tab = NewSection(env, "Tabs", "T", Nothing)
        Dim a = NewSection(env, "A", "S", parentID:=tab.Prop("ID").Value)
        Dim b = NewSection(env, "B", "S", parentID:=tab.Prop("ID").Value)
        Dim rootSection = NewSection(env, "Root", "S")
        ' True moves up: B goes from 2 to 1 and A from 1 to 2.
        ScriptDisplayOrderQueries.ChangeDisplayOrder(env, b.Prop("ID").Value, True, HostPageID)
        Assert.Equal(1L, Read(b.Prop("ID").Value, "DisplayOrder"))
        Assert.Equal(2L, Read(a.Prop("ID").Value, "DisplayOrder"))
        ' The first can't move up, the last can't move down; a root section is not a sibling of a tab page's.
        ScriptDisplayOrderQueries.ChangeDisplayOrder(env, b.Prop("ID").Value, True, HostPageID)
        ScriptDisplayOrderQueries.ChangeDisplayOrder(env, a.Prop("ID").Value, False, HostPageID)
        Assert.Equal(1L, Read(b.Prop("ID").Value, "DisplayOrder"))
        Assert.Equal(2L, Read(a.Prop("ID").Value, "DisplayOrder"))
        ' A section saved without a parent gets no number, and the moves above did not give it
        ' one.
        Assert.Null(Read(rootSection.Prop("ID").Value, "DisplayOrder"))
    End Sub
End Class
