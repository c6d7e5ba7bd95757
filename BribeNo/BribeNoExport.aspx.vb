' Lists script sections joined with their supported page, section-type description and optional
' parent section, narrowed by the page's filter controls, and lets an admin download chosen
' sections as an XML file. Page_Load fills the page filter and then calls HandleExport on every
' load. HandleExport only exports when an ExportID is set or a postback arrives with DoExport at
' 1. The grid calls List_OnQuery to fetch rows through GetData and List_OnGetData to render them,
' and its checkbox column carries section IDs. On export, GetDefinitionsToExport reads the chosen
' IDs into EasySection objects, CreateXML serializes them with XmlSerializer, and SendXmlToBrowser
' writes the result as an attachment and ends the response.
Imports BribeNo.General
Imports Exact.Data
Imports Exact.Common
Imports Exact.Web.UI.Page
Imports Exact.Web.UI.Controls
Imports Exact.Core
Imports System.IO
Imports System.Xml.Serialization

Public Class BribeNoExport
    Inherits Exact.Web.UI.Page.Base

#Region "Fields"

    ''' <summary>
    ''' Column positions in GetData's select string; rows are read by index, so this order must
    ''' match that string exactly.
    ''' </summary>
    Private Enum Fields
        ID
        Caption
        CaptionID
        PageCaption
        PageCaptionID
        IsMaint
        Enabled
        Description
        Created
        Modified
        SectionType
        SectionDescription
        SectionDescriptionTermID
        ParentID
        ParentCaption
        ParentCaptionID
    End Enum

    ''' <summary>
    ''' Column positions in GetDefinitionsToExport's Select string; RoleID reads the RoleIDs column
    ''' and ParentID reads ParentSectionID.
    ''' </summary>
    Private Enum ExportFields
        ID
        Caption
        CaptionID
        PageID
        Script
        Enabled
        Description
        RoleID
        Criteria
        CaptionXML
        SectionType
        ParentID
        DisplayOrder
    End Enum

#End Region

#Region "Members"
    Private Const PAGE_MAINT As String = "BribeNoSection.aspx"
#End Region

#Region "Page_Init"

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        Me.MultiBrowserSupport = True
        Me.AppUserLicenseType = UserLicenseType.ClientUser
        Me.AppSecurityLevel = 10
    End Sub

#End Region

#Region "Page_Load"

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not env.IsAdmin Then AccessDenied()

        ' If loading pages or exporting throws, the page shows only the exception message and
        ' hides the export button, the filter and the grid.
        Try
            UIHelpers.LoadSupportedPages(env, FilterPage)
            HandleExport()

        Catch ex As Exception
            errmsg.Mode = BCErrorMessages.BCErrorMessagesMode.Errors
            errmsg.Errors.Add(ex.Message)
            btnExport.Visible = False
            crFilter.Visible = False
            crData.Visible = False
        End Try

        ' DoExport is reset after every load, so later postbacks such as sorting or filtering do
        ' not export again unless the client sets it back to 1.
        DoExport.Value = 0
    End Sub

#End Region

#Region "Data"

    Private Function GetData()
        Dim query As New QueryBuilder(conn)

        With query
            .AppendSelect("s.ID, s.Caption, s.CaptionID, p.Caption, p.CaptionID, p.IsMaintScreen, s.Enabled, s.Description, s.syscreated, s.sysmodified, s.SectionType, dd.Description, dd.TermID, parent.ID, parent.Caption, parent.CaptionID")
            .AppendFrom("BribeNoSupportedPages p")
            .AppendFrom(JoinType.InnerJoin, "BribeNoSections s", "s.PageID = p.ID")
            ' This is an inner join, so a section whose SectionType has no matching DDtests row
            ' drops out of the list.
            .AppendFrom(JoinType.InnerJoin, "DDtests dd", "dd.TableName = 'BribeNoSections' and dd.FieldName = 'SectionType' and dd.DatabaseChar = s.SectionType")
            ' This is a left join, so top-level sections stay in the list and their parent columns
            ' come back empty.
            .AppendFrom(JoinType.LeftOuterJoin, "BribeNoSections parent", "parent.ID = s.ParentSectionID")

            ' Each filter adds a condition only when it has a value; with no filters set, every
            ' section of every supported page is listed.
            If FilterEnabled.Value IsNot Nothing Then
                .AppendWhere("s.Enabled", FilterEnabled.Value)
            End If

            If FilterTitle.Value IsNot Nothing Then
                Dim op As Operators = CType(FilterTitleOperator.Value, Operators)
                .AppendWhere("s.Caption", op, FilterTitle.Value)
            End If

            If FilterModified.Value IsNot Nothing Then
                ' Modified-date filtering uses the range from ValueFrom to ValueTo.
                .AppendWhere("s.Sysmodified", FilterModified.ValueFrom, FilterModified.ValueTo)
            End If

            If FilterSectionType.Value IsNot Nothing Then
                .AppendWhere("s.SectionType", FilterSectionType.Value)
            End If

            ' The tab-page filter matches on the parent section ID.
            If FilterTabPage.Value IsNot Nothing Then
                .AppendWhere("s.ParentSectionID", FilterTabPage.Value)
            End If

            If FilterPage.Value IsNot Nothing Then
                .AppendWhere("s.PageID", FilterPage.Value)
            End If

            ' Grid column names map to SQL sort columns; an empty or unknown sort column falls
            ' back to the modified date. The grid's descending flag applies in every case.
            Select Case List.SortColumn
                Case "colCaption"
                    .AppendOrderBy("s.Caption", List.SortDescending)
                Case "colDescription"
                    .AppendOrderBy("s.Description", List.SortDescending)
                Case "colPage"
                    .AppendOrderBy("p.Caption", List.SortDescending)
                Case "colIsMaint"
                    .AppendOrderBy("p.IsMaintScreen", List.SortDescending)
                Case "colEnabled"
                    .AppendOrderBy("s.Enabled", List.SortDescending)
                Case "colCreated"
                    .AppendOrderBy("s.Syscreated", List.SortDescending)
                Case Else
                    .AppendOrderBy("s.Sysmodified", List.SortDescending)
            End Select
        End With

        Return conn.Query(query)
    End Function

#End Region

#Region "List"

    Protected Sub List_OnQuery(sender As Object, e As EventArgs)
        With List
            .Data = GetData()
            ' An empty result shows a "No data found" message and hides the grid instead of
            ' showing an empty table.
            If .Rows = 0 Then
                errNoDataFound.Errors.Add(term.String(6450, "No data found."))
                .Visible = False
            End If
        End With
    End Sub

    Protected Sub List_OnGetData(sender As Object, e As EventArgs)
        Dim x As Int32 = 0
        With List
            For x = 0 To List.Rows - 1
                .RowStart(x)
                ' Each caption links to the maintenance page in update mode for that row's section
                ' ID.
                Dim url As New UrlCreator(env)
                url.Ref = PAGE_MAINT
                url.Add("BCAction", BCActions.Update)
                url.Add("ID", List.Data(x, Fields.ID))
                ' The ticked values in cCheck.Value are the section IDs that GetDefinitionsToExport
                ' looks up.
                cCheck.RowCellCheck(.Data(x, Fields.ID))
                ' The caption is translated through its term ID, with the stored caption text
                ' passed as the fallback.
                .RowCellRef(term.String(CInt(.Data(x, Fields.CaptionID)), CStr(.Data(x, Fields.Caption))), url.ToString)
                .RowCell(CStr(.Data(x, Fields.Description)))
                .RowCellTerm(CInt(.Data(x, Fields.SectionDescriptionTermID)), CStr(.Data(x, Fields.SectionDescription)))
                .RowCellTerm(CInt(.Data(x, Fields.ParentCaptionID)), CStr(.Data(x, Fields.ParentCaption)))
                .RowCellTerm(CInt(.Data(x, Fields.PageCaptionID)), CStr(.Data(x, Fields.PageCaption)))
                .RowCellCheck(CBool(.Data(x, Fields.IsMaint)), Checkmark.Alternate, "align=""center""")
                .RowCellCheck(CBool(.Data(x, Fields.Enabled)), Checkmark.Default, "align=""center""")
                .RowCellDate(CDate(.Data(x, Fields.Created)))
                .RowCellDate(CDate(.Data(x, Fields.Modified)))
                .RowEnd()
            Next
        End With
    End Sub

#End Region

#Region "Export"

    Private Sub HandleExport()
        ' Export runs when ExportID is set, or on a postback with DoExport equal to 1. For
        ' example, a first load with no ExportID skips it, a load with ExportID exports that one
        ' section, and a postback with DoExport at 1 exports the ticked rows.
        If Not (ExportID.Value Is Nothing AndAlso (Not IsPostBack OrElse DoExport.Value <> 1)) Then
            Dim exportDefinitions As List(Of EasySection) = GetDefinitionsToExport()

            ' Nothing ticked, or IDs that match no rows, gives an error message and no download.
            If exportDefinitions.Count = 0 Then
                errmsg.Mode = BCErrorMessages.BCErrorMessagesMode.Errors
                errmsg.Errors.Add(term.String(13926, "You haven't selected anything."))
            Else
                Dim xml As String = CreateXML(exportDefinitions)

                Dim filename As String
                ' A single-ID export puts the first definition's description in the file name;
                ' illegal file name characters are then replaced.
                If ExportID.Value IsNot Nothing Then
                    filename = $"{term.String(0, "EasyScript")} - {term.String(17083, "Export")} ({exportDefinitions(0).Description}).xml"
                Else
                    filename = $"{term.String(0, "EasyScript")} - {term.String(17083, "Export")}.xml"
                End If

                filename = Settings.ReplaceIllegalFileNameChars(filename)
                ExportID.Value = Nothing

                SendXmlToBrowser(xml, filename)
            End If
        End If
    End Sub

    Private Function GetDefinitionsToExport() As List(Of EasySection)
        Dim returnList As New List(Of EasySection)
        Dim selection As New List(Of Object)
        ' ExportID takes precedence, so a single-ID export ignores any ticked checkboxes.
        If ExportID.Value Is Nothing Then
            If cCheck.Value IsNot Nothing Then
                For Each value As Object In cCheck.Value
                    selection.Add(value)
                Next
            End If
        Else
            selection.Add(ExportID.Value)
        End If

        Dim q As New QueryBuilder(conn)
        With q
            .Select = "ID, Caption, CaptionID, PageID, Script, Enabled, Description, RoleIDs, Criteria, CaptionXML, SectionType, ParentSectionID, DisplayOrder"
            .From = "BribeNoSections"
            .AppendWhere("ID", Operators.EqualToList, selection.ToArray())
        End With
        Dim table As Object = conn.Query(q)

        ' A null result gives an empty list, which HandleExport reports as nothing selected.
        If table Is Nothing Then Return returnList

        ' The result is a two-dimensional (row, column) array, so UBound on its first dimension
        ' gives the last row index.
        For x As Int32 = 0 To UBound(table)
            Dim definition As New EasySection
            With definition
                .ID = New Guid(table(x, ExportFields.ID).ToString())
                .Caption = table(x, ExportFields.Caption)
                .CaptionID = table(x, ExportFields.CaptionID)

                .Description = table(x, ExportFields.Description)
                .PageID = New Guid(table(x, ExportFields.PageID).ToString())

                .Script = table(x, ExportFields.Script)
                ' Enabled is stored as a number; any nonzero value becomes True.
                .Enabled = (table(x, ExportFields.Enabled) <> 0)

                ' A null role value leaves RoleID at the EasySection default.
                If table(x, ExportFields.RoleID) IsNot Nothing Then _
                    .RoleID = table(x, ExportFields.RoleID)

                .Criteria = table(x, ExportFields.Criteria)
                .CaptionXML = table(x, ExportFields.CaptionXML)
                .SectionType = table(x, ExportFields.SectionType)

                ' A top-level section is exported with Guid.Empty as its parent ID instead of
                ' null.
                If table(x, ExportFields.ParentID) Is Nothing Then
                    ' Leeg laten
                    .ParentSectionID = Guid.Empty
                Else
                    .ParentSectionID = New Guid(table(x, ExportFields.ParentID).ToString())
                End If

                .DisplayOrder = table(x, ExportFields.DisplayOrder)
            End With
            returnList.Add(definition)
        Next
        Return returnList
    End Function

    Private Function CreateXML(ByRef Definitions As List(Of EasySection)) As String
        Dim streamXML As New StringWriter()
        ' The serializer is built for the List(Of EasySection) type, so the whole list becomes one
        ' XML document with one element per definition.
        Dim x As New XmlSerializer(Definitions.GetType)
        x.Serialize(streamXML, Definitions)
        Dim retval As String = streamXML.ToString
        streamXML.Close()

        Return retval
    End Function

    ''' <summary>
    ''' Clearing output and headers first means only the XML reaches the browser. Expires -1 stops
    ''' caching, the attachment disposition makes the browser download the file under the given
    ''' name, and Response.End stops the page so no page markup follows.
    ''' </summary>
    Private Sub SendXmlToBrowser(xml As String, filename As String)
        Response.Clear()
        Response.ClearHeaders()
        Response.Expires = -1
        Response.ContentType = "application/xml; charset=""utf-8"""
        Response.AddHeader("Content-Disposition", "attachment;filename=""" + filename + """")
        Response.Write(xml)
        Response.End()
    End Sub

#End Region

End Class
