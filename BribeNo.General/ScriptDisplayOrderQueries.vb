Imports Exact.Core
Imports Exact.Data

''' <summary>
''' The display order of sections. Sections in a tab page are numbered 1, 2, 3... within their tab page;
''' sections and tab pages on the root level of a page are numbered each among their own type, so a
''' section and a tab page may hold the same number.
''' </summary>
Public Module ScriptDisplayOrderQueries

    Private Enum SiblingFields
        ID
        DisplayOrder
    End Enum

    ''' <summary>
    ''' The number after the highest display order of the sections in the tab page ParentSectionID (1 for an empty one).
    ''' </summary>
    Public Function GetHighestDisplayOrder(ByRef env As Environment, ByVal ParentSectionID As String) As Integer
        Dim qb As New QueryBuilder(env.Connection)
        qb.Select = "IsNull(max(DisplayOrder), 0) + 1"
        qb.From = "BribeNoSections"
        qb.AppendWhereParameter("ParentSectionID", 1)
        Return CInt(env.Connection.Query(qb, ParentSectionID, EDLQueryOptions.ExecuteScalar))
    End Function

    Public Sub SaveDisplayOrder(ByRef env As Environment, ByVal SectionID As String, ByVal DisplayOrder As Integer)
        Dim update As New UpdateBuilder(env.Connection)
        update.Table = "BribeNoSections"
        update.AppendSetValue("DisplayOrder", DisplayOrder)
        update.AppendWhereParameter("ID", 1)
        env.Connection.Exec(update, SectionID)
    End Sub

    ''' <summary>
    ''' Numbers the sections of each tab page on the page 1, 2, 3... in their display order. Where two hold the
    ''' same number, SectionID (the one just changed) takes the place.
    ''' </summary>
    Public Sub UpdateDisplayOrderByPageID(ByRef env As Environment, ByVal PageID As String, ByVal SectionID As String)
        Dim qb As New QueryBuilder(env.Connection)
        qb.Select = "s.ID, s.DisplayOrder, s.ParentSectionID"
        qb.From = "BribeNoSections s"
        qb.AppendWhereParameter("s.PageID", 1)
        qb.AppendWhereUnsecure("s.ParentSectionID is not null")
        qb.OrderBy = "s.ParentSectionID, IsNull(s.DisplayOrder, 0), case when s.ID = @2 then 0 else 1 end, s.Caption"
        Dim rows As Object = env.Connection.Query(qb, New Object() {PageID, SectionID})
        If rows Is Nothing Then Exit Sub

        Dim number As Integer = 0
        For i As Integer = 0 To UBound(rows)
            If i = 0 OrElse rows(i, 2) <> rows(i - 1, 2) Then number = 0
            number += 1
            If rows(i, SiblingFields.DisplayOrder) Is Nothing OrElse rows(i, SiblingFields.DisplayOrder) <> number Then
                SaveDisplayOrder(env, rows(i, SiblingFields.ID), number)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Moves the section one place up or down among its siblings (the sections of its tab page, or on the root
    ''' level of the page those of its own type), and numbers the siblings 1, 2, 3... in their new order.
    ''' </summary>
    Public Sub ChangeDisplayOrder(ByRef env As Environment, ByVal SectionID As String, ByVal MoveUp As Boolean, ByVal PageID As String)
        Dim qb As New QueryBuilder(env.Connection)
        qb.Select = "s.ID, s.DisplayOrder"
        qb.From = "BribeNoSections s"
        qb.AppendFrom(JoinType.Inner, "BribeNoSections m", "m.ID = @1 and (s.ParentSectionID = m.ParentSectionID or (s.ParentSectionID is null and m.ParentSectionID is null and s.SectionType = m.SectionType))")
        qb.AppendWhereParameter("s.PageID", 2)
        qb.OrderBy = "IsNull(s.DisplayOrder, 0), s.Caption"
        Dim rows As Object = env.Connection.Query(qb, New Object() {SectionID, PageID})
        If rows Is Nothing Then Exit Sub

        Dim order As New List(Of String)
        For i As Integer = 0 To UBound(rows)
            order.Add(CStr(rows(i, SiblingFields.ID)))
        Next

        Dim index As Integer = order.IndexOf(SectionID)
        Dim other As Integer = If(MoveUp, index - 1, index + 1)
        If index < 0 OrElse other < 0 OrElse other >= order.Count Then Exit Sub
        order(index) = order(other)
        order(other) = SectionID

        For i As Integer = 0 To order.Count - 1
            SaveDisplayOrder(env, order(i), i + 1)
        Next
    End Sub

End Module
