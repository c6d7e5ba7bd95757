' Drives an admin-only edit card for one script section or tab page record, bound through the
' business component bc, and lists the sections nested under a tab page. Page_Load runs in a fixed
' order: access checks, then clearing unused fields before bc.Apply saves, then InitUI builds the
' card from the applied record. Hidden fields posted back from the list's client scripts ask for a
' reorder or an enable toggle, and these are handled last and reset. CreateURL carries the list
' page's filter values on every link, so returning to the list keeps its filters.
Imports Exact.Web.UI.Controls
Imports Exact.Core
Imports Exact.Common
Imports Exact.Data
Imports Exact.Repository
Imports BribeNo.General

Partial Public Class BribeNoSection
    Inherits Exact.Web.UI.Page.Base

    ''' <summary>
    ''' Column positions in the rows returned by GetData; the order must match its select list (ID,
    ''' Caption, CaptionID, Enabled).
    ''' </summary>
    Private Enum Fields
        ID = 0
        Caption
        CaptionID
        Enabled
    End Enum

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        MultiBrowserSupport = True
        AppSecurityLevel = 10 'Only admin
        AppUserLicenseType = UserLicenseType.User

        ' Runs at Init, passing the PageID control, so that this happens before Load handles the
        ' postback.
        UIHelpers.LoadSupportedPages(env, PageID)

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Read only mode for non admin users.
        [ReadOnly] = Not env.IsAdmin

        ' StartAction None is the new-record case; non-admins are refused there, while existing
        ' records still open for them in read-only mode.
        If bc.StartAction = BCDataSourceAction.None Then
            If Not env.IsAdmin Then
                AccessDenied()
            End If
        End If

        If IsPostBack Then
            ' Clearing happens before bc.Apply so the save writes the emptied values.
            If bc.Action = BCDataSourceAction.Save OrElse _
               bc.Action = BCDataSourceAction.SaveAndNew OrElse _
               bc.Action = BCDataSourceAction.SaveAndNew Then
                If SectionType.Value = "T" Then

                    ' If a tabpage is saved, columns Script and ParentSectionID are cleared since they aren't used for tabpages.
                    Script.Value = Nothing
                    ParentSectionID.Value = Nothing

                End If
            End If
        End If

        bc.ListPage = CreateURL("BribeNoSections.aspx")
        ' Applies the requested action; after this a saved record has its ID, which the translate
        ' link and the child-section query rely on.
        bc.Apply()

        'Open the new screen to directly to translate the title after creating a new section
        If DoTranslate.Value = 1 AndAlso bc.Errors.Count = 0 Then
            Dim navigateURL As Object = "BribeNoSectionTitle.aspx?SectionID=" & bc.Prop("ID").Value
            AppendStartUpScript(String.Format("showTranslate('{0}');", navigateURL))
        End If

        ' Reorder and toggle requests run after the card is built; the hidden fields are reset
        ' afterwards so a later postback does not repeat them.
        InitUI()

        HandleUpDown()
        HandleActive()

        'Reset hidden controls
        DoTranslate.Value = 0
        MoveDirection.Value = ""
        MoveID.Value = Nothing
        ChangeActiveID.Value = Nothing

    End Sub

    Private Sub InitUI()
        ' Set card caption.
        hdr.Caption = "Easy Script - " & term.String(11133, "Section")
        hdr.CaptionID = 0

        ' A non-None start action means an existing record, so its page and section type are
        ' locked and its caption is shown in the header.
        If bc.StartAction <> BCDataSourceAction.None Then
            PageID.Enabled = False
            SectionType.Enabled = False
            hdr.CaptionSuffix = ":" & Caption.Value
            hdr.CaptionSuffixID = CType(CaptionID.Value, Integer)

            Script.StartFocus = True
            ' The translated marker appears only when CaptionXML holds non-blank text.
            If Not String.IsNullOrWhiteSpace(CType(bc.Prop("CaptionXML").Value, String)) Then
                imgTranslated.Visible = True
            End If
        Else
            hdr.CaptionSuffix = ":New"
            hdr.CaptionSuffixID = 1355

            PageID.StartFocus = True
        End If

        ' Only sections contains the script field.
        csScript.Visible = SectionType.Value = "S"


        If SectionType.Value = "S" Then

            ' A parent section id will never set the display order. This means it is only displayed on the tabpage and not separatly.
            cfParentSectionID.Visible = True

            ' Single quotes in the page id are doubled so it can sit inside the quoted SQL
            ' literal, limiting parent choices to tab pages ('T') of the same page.
            If PageID.Value IsNot Nothing Then
                ParentSectionID.ListValues = String.Format("select ID, Caption, CaptionID from BribeNoSections where SectionType = '{0}' and PageID = '{1}' order by Caption", "T", PageID.Value.ToString().Replace("'", "''"))
            End If

            csSections.Visible = False
            cfShowCaption.Visible = False
        Else
            ' A tabpage does not have a parent section id.
            cfParentSectionID.Visible = False

            ' A tabpage section doesn't contain sections.
            csSections.Visible = True

            cfShowCaption.Visible = True
        End If

        If [ReadOnly] Then
            btnSave.Visible = False
            btnDelete.Visible = False
        End If

        ' The visibility check runs after the read-only step above, so the child lookup happens
        ' only when delete is offered.
        If btnDelete.Visible Then
            If SectionType.Value = "T" Then
                ' No tabpages can be deleted that contains sections or tabpages.
                Dim q As New QueryBuilder(conn)
                q.Select = "1"
                q.From = "BribeNoSections"
                q.AppendWhereParameter("ParentSectionID", 1)
                ' Binds this record's ID as the ParentSectionID parameter; a non-Nothing scalar
                ' means at least one section points to this tab page.
                Dim res As Object = conn.Query(q, bc.Prop("ID").Value, EDLQueryOptions.ExecuteScalar)
                If res IsNot Nothing Then
                    btnDelete.Enabled = False
                End If
            End If
        End If


        #Region "Buttons"

        'Disable some buttons in readonly mode
        Dim showDeleteButtons As Boolean = False
        Dim showEasyListButtons As Boolean = False
        If Not [ReadOnly] Then
            'Show some buttons when section is selected
            If SectionType.Value = "S" Then
                showDeleteButtons = True
                ' The setting defaults to -1, so the EasyList button appears only when a request
                ' type of 0 or higher is configured.
                showEasyListButtons = env.Setting(SettingType.Program, "CSEasyListRequestType", -1) > -1
            End If
        End If

        btnAddEasyList.Visible = showEasyListButtons
        btnAddButtons.Visible = showDeleteButtons
        btnAddMonitorReplace.Visible = showDeleteButtons

        btnAddMonitorReplace.CaptionSuffix = ": " & term.ConstructTerm(225, "Monitor", 23780, "Replace")

        #End Region

        btnClose.navigateURL = CreateURL("BribeNoSections.aspx")

    End Sub

    ''' <summary>
    ''' Builds a link that keeps the list filters; numeric filters are skipped at -1 and text
    ''' filters when blank.
    ''' </summary>
    Private Function CreateURL(ByVal url As String, Optional ByVal ID As String = "") As String
        Dim create As New UrlCreator(env)
        create.Ref = url

        If FilterEnabled.Value > -1 Then
            create.Add("FilterEnabled", FilterEnabled.Value)
        End If
        If FilterTitleOperator.Value > -1 Then
            create.Add("FilterTitleOperator", FilterTitleOperator.Value)
        End If
        If Not String.IsNullOrWhiteSpace(FilterTitle.Value) Then
            create.Add("FilterTitle", FilterTitle.Value)
        End If
        If Not String.IsNullOrWhiteSpace(FilterSectionType.Value) Then
            create.Add("FilterSectionType", FilterSectionType.Value)
        End If
        If Not String.IsNullOrWhiteSpace(FilterTabPage.Value) Then
            create.Add("FilterTabPage", FilterTabPage.Value)
        End If
        If Not String.IsNullOrWhiteSpace(FilterPage.Value) Then
            create.Add("FilterPage", FilterPage.Value)
        End If
        If Not String.IsNullOrWhiteSpace(FilterModified_From.Value) Then
            create.Add("FilterModified_From", FilterModified_From.Value)
        End If
        If Not String.IsNullOrWhiteSpace(FilterModified_To.Value) Then
            create.Add("FilterModified_To", FilterModified_To.Value)
        End If

        ' A non-empty ID turns the link into an edit link, e.g. ID "42" adds BCAction=1 and ID=42.
        If ID.Length > 0 Then
            create.Add("BCAction", 1) 'BCDatasourceAction.Edit
            create.Add("ID", ID)
        End If

        CreateURL = create.ToString
    End Function

#Region "List"
    ''' <summary>
    ''' Supplies the list rows from GetData each time the list queries.
    ''' </summary>
    Protected Sub List_OnQuery(sender As Object, e As EventArgs)
        List.Data = GetData()
    End Sub

    ''' <summary>
    ''' Writes four cells per row: caption link, enabled toggle image, move-up arrow and move-down
    ''' arrow.
    ''' </summary>
    Protected Sub List_OnGetData(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ColumnCount As Integer = List.Columns.Count
        Dim I As Integer = 0
        Dim url As String
        Dim imgName As String

        With List
            For I = 0 To List.Rows - 1
                .RowStart(I)

                ' Caption
                url = CreateURL("BribeNoSection.aspx", .Data(I, Fields.ID))
                ' The caption is translated by its term ID, with the stored caption as fallback
                ' text.
                .RowCellRef(term.String(.Data(I, Fields.CaptionID), .Data(I, Fields.Caption)), url)

                ' Enabled
                If CType(.Data(I, Fields.Enabled), Boolean) Then
                    imgName = "check.svg"
                Else
                    imgName = "cross.svg"
                End If
                ' Clicking the image calls the page's ChangeActive script with the row ID, which
                ' posts back and is handled by HandleActive.
                .RowCellImageRef(imgName, "#", "", _
                                 String.Format("title=""{0}"" onClick=""ChangeActive('{1}');""", _
                                               term.ConstructTerm(37674, "Change", 9086, ":Enabled"), .Data(I, Fields.ID)))

                ' Up
                If I = 0 Then
                    .RowCellSpace(1)
                Else
                    .RowCellImageRef("sort_asc_active_.svg", "#", "", _
                                     String.Format("title=""{0}"" onClick=""MoveUpDown('U', '{1}');""", _
                                                   term.ConstructTerm(10535, "Move", 31309, ":Up"), .Data(I, Fields.ID)))
                End If

                ' Down
                If I < List.Rows - 1 Then
                    .RowCellImageRef("sort_desc_active_.svg", "#", "", _
                                     String.Format("title=""{0}"" onClick=""MoveUpDown('D', '{1}');""", _
                                                   term.ConstructTerm(10535, "Move", 31310, ":Down"), .Data(I, Fields.ID)))
                Else
                    .RowCellSpace(1)
                End If

                .RowEnd()
            Next I
        End With
    End Sub

    ''' <summary>
    ''' Returns the sections whose parent is the current record, in display order and then by
    ''' caption.
    ''' </summary>
    Private Function GetData() As Object
        Dim q As New QueryBuilder(conn)
        q.AppendSelect("s.ID, s.Caption, s.CaptionID, s.Enabled")
        q.AppendFrom("BribeNoSupportedPages p")
        ' The inner join drops any section whose page has no row in BribeNoSupportedPages.
        q.AppendFrom(JoinType.Inner, "BribeNoSections s", "s.PageID = p.ID")
        q.AppendWhere("s.ParentSectionID", bc.Prop("ID").Value)
        q.OrderBy = "s.DisplayOrder, s.Caption"

        Return conn.Query(q)
    End Function

#End Region

#Region "MultiSelect"

    Private Sub bc_BeforeUpdate(ByVal Sender As Object, ByVal e As System.EventArgs) Handles bc.BeforeUpdate
        ' Copies the multi-select's storage form into the record just before it is written.
        bc.Prop("RoleIDs").Value = RoleIDs.StorageValue
    End Sub

    Private Sub bc_AfterEdit(ByVal Sender As Object, ByVal e As System.EventArgs) Handles bc.AfterEdit
        ' Converts the stored role list back to integers for the control; an empty result clears
        ' the selection instead of setting an empty array.
        Dim RoleIDs_sc As List(Of Integer) = MultiSelectHelper.MultiSelectToInteger(bc.Prop("RoleIDs").Value)
        If RoleIDs_sc.Count > 0 Then
            Me.RoleIDs.Value = RoleIDs_sc.ToArray
        Else
            Me.RoleIDs.Value = Nothing
        End If
    End Sub

#End Region

#Region "Move Up Down"

    ''' <summary>
    ''' Acts only on a posted direction of "U" or "D" together with a row ID, and hands the reorder
    ''' to the shared display-order routine within the current page.
    ''' </summary>
    Private Sub HandleUpDown()
        If Not String.IsNullOrWhiteSpace(MoveDirection.Value) Then
            If (MoveDirection.Value = "U" OrElse MoveDirection.Value = "D") AndAlso MoveID.Value IsNot Nothing Then
                Dim moveUp As Boolean = MoveDirection.Value = "U"

                ' Because the list is stored like this:
                '     Display Order
                ' -----------------
                ' 1   BribeNoSection 1     <- Always on top!
                ' 1   BribeNoTabPage 1
                ' 1.1 BribeNoSection 1.1 
                ' 1.2 BribeNoSection 1.2 
                ' 2   BribeNoTabPage 2
                ' 2.1 BribeNoSection 2.1 
                ' 3   BribeNoSection 3     <- Always on top off tabpage 1 and 2!
                ' 3   BribeNoTabPage 3
                ' 3.1 BribeNoSection 3.1 
                ' 3.2 BribeNoSection 3.2 
                ' Regular sections and tabpages are stored on the root level, therefore it is possible the contain the same display order.
                ' To round up tabpages, the -- .Value and .Value ++ "hack" is executed.
                ' To round up sections in tabpage down. Therefore is an exception made.
                ' This will lead to the following list after moving Section 1 down:
                '     Display Order
                ' -----------------
                ' 1   BribeNoTabPage 1
                ' 1.1 BribeNoSection 1.1 
                ' 1.2 BribeNoSection 1.2 
                ' 1   BribeNoSection 1     
                ' 2   BribeNoTabPage 2
                ' 2.1 BribeNoSection 2.1 
                ' 3   BribeNoSection 3     
                ' 3   BribeNoTabPage 3
                ' 3.1 BribeNoSection 3.1 
                ' 3.2 BribeNoSection 3.2 

                General.ScriptDisplayOrderQueries.ChangeDisplayOrder(env, MoveID.Value, moveUp, PageID.Value)
            End If
        End If
    End Sub

#End Region

#Region "Active en disable sections"

    ''' <summary>
    ''' Toggles one section's Enabled flag through its own business component, so the card's bc
    ''' record is left untouched.
    ''' </summary>
    Private Sub HandleActive()
        If ChangeActiveID.Value IsNot Nothing Then
            Dim ed As New BusinessComponent(env, "BribeNoSections")
            ed.Edit(ChangeActiveID.Value)
            ' Loads the row by the posted ID, negates its current value and saves, so a true flag
            ' becomes false and the reverse.
            ed.Prop("Enabled").Value = Not ed.Prop("Enabled").Value
            ed.Update()
            ed = Nothing
        End If
    End Sub

#End Region

End Class
