''' <summary>
''' Code-behind for an admin list page of sections. On each load it grants editing to
''' administrators, fills the page and tab-page filter lists, and applies any pending Enabled toggle
''' posted in ChangeState. When the list queries, GetData builds a filtered and sorted join of
''' supported pages, sections, their type description and parent section. List_OnGetData then
''' renders one row per record, followed by licence notice rows. CreateURL carries the current
''' filters into links to the maintenance page, so they come back with the same context.
''' </summary>
Public Class BribeNoSections
    Inherits Exact.Web.UI.Page.Base
    Const PAGE_MAINT As String = "BribeNoSection.aspx"
    Private IsEditable As Boolean
    ''' <summary>
    ''' Members are in the same order as the SELECT columns in GetData, because rows are read by
    ''' position through List.Data(I, Fields.X); reordering either one alone shifts every cell.
    ''' </summary>
    Private Enum Fields
        ID
        Caption
        CaptionID
        IsTranslated
        PageCaption
        PageCaptionID
        IsMaint
        [Type]
        TypeDescription
        TypeDescriptionTermId
        Criteria
        Enabled
        Description
        Created
        Modified
        ParentID
        ParentCaption
        ParentCaptionID
    End Enum

#Region " Page_Init "
    Private Sub Page_Init(sender As System.Object, e As System.EventArgs) Handles MyBase.Init
        MultiBrowserSupport = True
        AppSecurityLevel = 10
        AppUserLicenseType = Exact.Common.UserLicenseType.External
    End Sub
#End Region

#Region " Page_Load "
    Private InDemoMode As Boolean = False
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only administrators may edit, which gates the New button, the Enabled toggle and the
        ' clickable checkbox.
        IsEditable = env.IsAdmin

        InitUI()
        DoChangeState()
    End Sub


    Private Sub InitUI()
        ' The maintenance link is built only when the button is shown; BCAction 0 tells CreateURL
        ' to pass the selected page and tab page on.
        btnNew.Visible = IsEditable
        If btnNew.Visible Then btnNew.navigateURL = CreateURL(PAGE_MAINT, 0)

        General.UIHelpers.LoadSupportedPages(env, FilterPage)

        ' The tab-page filter lists only sections of type 'T', narrowed to the selected page when
        ' one is chosen.
        If FilterPage.Value Is Nothing Then
           FilterTabPage.ListValues = "select ID, Caption, CaptionID from BribeNoSections where SectionType = 'T' order by Caption"
        Else
            FilterTabPage.ListValues = "select ID, Caption, CaptionID from BribeNoSections where SectionType = 'T' and PageID = " & conn.Literal(FilterPage.Value, 0) & " order by Caption"
        End If

    End Sub

    Private Sub DoChangeState()
        ' ChangeState.Value is used as the key of the section to edit. Its Enabled flag is
        ' inverted under a write lock, so a click flips the current stored value rather than
        ' setting a fixed one.
        If IsEditable AndAlso ChangeState.Value IsNot Nothing Then
            Try
                Dim bc As New Exact.Repository.BusinessComponent(env, "BribeNoSections")

                bc.Edit(ChangeState.Value, Exact.Repository.ERLockMode.Write, Exact.Repository.EREditOptions.None)
                bc.Prop("Enabled").Value = Not bc.Prop("Enabled").Value
                bc.Update()
                bc = Nothing

            Catch ex As Exception
                ' A failed edit or update is reported on the page instead of aborting the request.
                errMsg.Errors.Add(ex.Message)
            End Try
        End If
        ' Cleared after every attempt, whether it succeeded or failed, and also when the user may
        ' not edit.
        ChangeState.Value = Nothing
    End Sub
#End Region

#Region " List Events "

    Protected Sub List_OnQuery(sender As Object, e As EventArgs)
        With List
            .Data = GetData()
            ' With zero rows the list is hidden and a translated "No data found." message is shown
            ' instead.
            If .Rows = 0 Then
                errNoDataFound.Errors.Add(term.String(6450, "No data found."))
                .Visible = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds a link to url that repeats each filter that is set; dates use the compact date
    ''' format. BCAction of -1 (the default) and an empty ID are left out. For example,
    ''' CreateURL(PAGE_MAINT, 1, "42") with only FilterEnabled set adds FilterEnabled, BCAction=1
    ''' and ID=42.
    ''' </summary>
    Private Function CreateURL(url As String, Optional BCAction As Int32 = -1, Optional ID As String = "") As String
        Dim uc As New Exact.Core.UrlCreator(env)
        uc.Ref = url

        If FilterEnabled.Value IsNot Nothing Then
            uc.Add("FilterEnabled", FilterEnabled.Value)
        End If

        If Not String.IsNullOrWhiteSpace(FilterTitle.Value) Then
            ' The operator is only passed along together with a non-blank title, so it never
            ' travels alone.
            uc.Add("FilterTitleOperator", FilterTitleOperator.Value)
            uc.Add("FilterTitle", FilterTitle.Value)
        End If

        If Not String.IsNullOrWhiteSpace(FilterSectionType.Value) Then
            uc.Add("FilterSectionType", FilterSectionType.Value)
        End If

        If Not String.IsNullOrWhiteSpace(FilterTabPage.Value) Then
            uc.Add("FilterTabPage", FilterTabPage.Value)
        End If

        If Not String.IsNullOrWhiteSpace(FilterPage.Value) Then
            uc.Add("FilterPage", FilterPage.Value)
        End If

        If FilterModified.ValueFrom IsNot Nothing Then
            uc.Add("FilterModified_From", env.FormatDateTime(FilterModified.ValueFrom, Exact.Common.DateTimeFormat.Date_Compact))
        End If

        If FilterModified.ValueTo IsNot Nothing Then
            uc.Add("FilterModified_To", env.FormatDateTime(FilterModified.ValueTo, Exact.Common.DateTimeFormat.Date_Compact))
        End If

        If BCAction > -1 Then
            uc.Add("BCAction", BCAction)
        End If

        If Not String.IsNullOrEmpty(ID) Then
            uc.Add("ID", ID)
        End If

        If BCAction = 0 Then
            'BCAction = 0 This is new.. In the new page we could not anymore select the tab and page. So let's pas it.
            If FilterPage.Value isnot nothing Then
                uc.Add("PageID", FilterPage.Value)
            End If

            If FilterTabPage.Value isnot nothing Then
                uc.Add("ParentSectionID", FilterTabPage.Value)
            End If
        End If
        Return uc.ToString
    End Function

    Protected Sub List_OnGetData(sender As Object, e As EventArgs)
        ' The column count sets the colspan of the notice rows below, so they stretch across the
        ' whole table.
        Dim nr_of_columns As Integer = List.Columns.Count
        Dim I As Integer = 0
        Dim lic As General.LicenseFile = Nothing

        With List
            Dim URL As String
            For I = 0 To .Rows - 1
                .RowStart(I)
                ' Each caption links to the maintenance page in edit mode (BCAction 1) for that
                ' row's ID.
                URL = CreateURL(PAGE_MAINT, 1, .Data(I, Fields.ID))

                ' The caption is looked up as a term by CaptionID, with the stored Caption as
                ' fallback text.
                .RowCellRef(term.String(.Data(I, Fields.CaptionID), .Data(I, Fields.Caption)), URL, , )

                .RowCell(.Data(I, Fields.Description), , True)

                ' For maintenance-screen pages the page cell also gets the "Edit" term; otherwise
                ' it gets term 0 and empty text.
                If .Data(I, Fields.IsMaint) Then
                    .RowCellTerm(.Data(I, Fields.PageCaptionID), .Data(I, Fields.PageCaption), 25319, "Edit")
                Else
                    .RowCellTerm(.Data(I, Fields.PageCaptionID), .Data(I, Fields.PageCaption), 0, "")
                End If

                .RowCellTerm(.Data(I, Fields.TypeDescriptionTermId), .Data(I, Fields.TypeDescription))

                ' Sections without a parent get an empty cell, so the column stays aligned.
                If .Data(I, Fields.ParentID) Is Nothing Then
                    .RowCellSpace()
                Else
                    .RowCellTerm(.Data(I, Fields.ParentCaptionID), .Data(I, Fields.ParentCaption))
                End If


                If String.IsNullOrWhiteSpace(.Data(I, Fields.Criteria)) Then
                    .RowCellSpace()
                Else
                    .RowCell(.Data(I, Fields.Criteria), , True)
                End If

                ' For editors, clicking the checkbox calls ChangeActiveState with the row's ID.
                ' Others see the same styling but have no click handler.
                If IsEditable Then
                    .RowCellCheck(.Data(I, Fields.Enabled), ,
                        "align=""center"" style=""cursor: pointer;"" onClick=""ChangeActiveState('" & .Data(I, Fields.ID) & "');""")
                Else
                    .RowCellCheck(.Data(I, Fields.Enabled), ,
                     "align=""center"" style=""cursor: pointer;""")
                End If
                .RowCellDate(.Data(I, Fields.Modified))

                .RowEnd()
            Next
        End With

        Dim license As New General.License
        ' lic starts as Nothing and is read again after this call, including in the expiry check
        ' below.
        If license.HasValidLicense(env, conn, lic, Nothing) Then
            ' License is ok
            InDemoMode = False
        Else
            InDemoMode = True
            ' Notice rows continue numbering after the last data row.
            I += 1
            With List
                .RowStart(I)
                .RowCell("<span style=""color: red;"">" & term.String(508, "Demo licence") & "</span>", "colspan=""" & nr_of_columns & """", False)
                .RowEnd()
                If Not lic Is Nothing Then
                    ' The validity period is shown only for a licence file whose status is valid
                    ' or expired.
                    If lic.Status = General.LicenseFile.LicenseStatus.elsValid OrElse
                        lic.Status = General.LicenseFile.LicenseStatus.elsExpired Then
                        Dim s As String = String.Format(term.String(34381, "The licence was valid from {0} until {1}."), env.FormatDateTime(lic.StartDate, Exact.Common.DateTimeFormat.Date_Compact), env.FormatDateTime(lic.EndDate, Exact.Common.DateTimeFormat.Date_Compact))
                        I += 1
                        With List
                            .RowStart(I)
                            .RowCell("<span style=""color: red;"">" & s & "</span>", "colspan=""" & nr_of_columns & """", False)
                            .RowEnd()
                        End With
                    End If
                End If
                I += 1
                With List
                    .RowStart(I)
                    .RowCell("<span style=""color: red;"">Please contact your Exact reseller or Fabrikam Solutions if you'd like to use this tool.</span>" _
                            , "colspan=""" & nr_of_columns & """", False)
                    .RowEnd()
                End With
            End With
        End If

        ' The soon-to-expire warning is checked separately from demo mode, so it can appear even
        ' when the licence check passed.
        If Not lic Is Nothing Then
            If lic.Status = General.LicenseFile.LicenseStatus.elsBeforeExpire Then
                ' The compact end date is passed into the term as its argument.
                Dim s As String = term.ConstructTerm(553, "Your licence will expire soon.", 0, env.FormatDateTime(lic.EndDate, Exact.Common.DateTimeFormat.Date_Compact))
                I += 1
                With List
                    .RowStart(I)
                    .RowCell("<span style=""color: red;"">" & s & " Please contact your Exact reseller or Fabrikam Solutions if you'd like to use this tool.</span>", "colspan=""" & nr_of_columns & """", False)
                    .RowEnd()
                End With
            End If
        End If
    End Sub

#End Region

#Region " GetData "
    Private Function GetData()
        ' The result columns must stay in the order of the Fields enum.
        Dim qb As New Exact.Data.QueryBuilder(conn)

        With qb
            '0=ID
            '1=Caption(Translated)
            '2=CaptionID
            '3=Caption translated (0/1)
            '4=pageCaption(Translated)
            '5=pageCaptionID
            '6=PageMaint
            '7=SectionType (Type)
            '8=Description of the sectiontype (Type)
            '9=Description termID of the SectionType
            '10=Criteria
            '11=Enabled
            '12=Description
            '13=Created
            '14=Modified
            '15=Parent ID
            '16=Parent caption (Translated)
            '17=parent caption ID
            .AppendSelect("s.ID, s.Caption, s.CaptionID, case when s.CaptionXML is null then 0 else 1 end as CaptionTranslated, " &
                                "p.Caption, p.CaptionID, p.IsMaintScreen, s.SectionType, dd.Description, dd.TermID, s.Criteria, " &
                                "s.Enabled, s.Description, s.syscreated, s.sysmodified, parent.ID, parent.Caption, parent.CaptionID")

            ' Starting from supported pages with a left join to sections means a page with no
            ' sections still returns a row whose section columns are null.
            .AppendFrom("BribeNoSupportedPages p")
            .AppendFrom(Exact.Data.JoinType.LeftOuter, "BribeNoSections s", "s.PageID = p.ID")

            ' The type description comes from DDtests rows for BribeNoSections.SectionType whose
            ' DatabaseChar matches the section's type code.
            .AppendFrom(Exact.Data.JoinType.LeftOuter, "DDtests dd", "dd.TableName = 'BribeNoSections' and dd.FieldName = 'SectionType' and dd.DatabaseChar = s.SectionType")
            .AppendFrom(Exact.Data.JoinType.Left, "BribeNoSections parent", "parent.ID = s.ParentSectionID")

            If FilterEnabled.Value IsNot Nothing Then
                .AppendWhere("s.Enabled", FilterEnabled.Value)
            End If

            If FilterTitle.Value IsNot Nothing Then
                ' The operator field's value is cast straight to Exact.Data.Operators, so it must
                ' hold a valid member of that enum.
                Dim op As Exact.Data.Operators = CType(FilterTitleOperator.Value, Exact.Data.Operators)
                .AppendWhere("s.Caption", op, FilterTitle.Value)
            End If

            If FilterModified.Value IsNot Nothing Then
                ' The modified-date filter passes the From and To values as a range.
                .AppendWhere("s.Sysmodified", FilterModified.ValueFrom, FilterModified.ValueTo)
            End If

            If FilterSectionType.Value IsNot Nothing Then
                .AppendWhere("s.SectionType", FilterSectionType.Value)
            End If

            If FilterTabPage.Value IsNot Nothing Then
                .AppendWhere("s.ParentSectionID", FilterTabPage.Value)
            End If

            If FilterPage.Value IsNot Nothing Then
                .AppendWhere("s.PageID", FilterPage.Value)
            End If

            ' Sorting follows the list's sort column name; any unknown or empty name falls back to
            ' the modification date in the list's chosen direction.
            Select Case List.SortColumn
                Case "colCaption" : .AppendOrderBy("s.Caption", List.SortDescending)
                Case "colCaptionTranslated" : .AppendOrderBy("CaptionTranslated", List.SortDescending)
                Case "colDescription" : .AppendOrderBy("s.Description", List.SortDescending)
                Case "colPage" : .AppendOrderBy("p.Caption", List.SortDescending)
                Case "colIsMaint" : .AppendOrderBy("p.IsMaintScreen", List.SortDescending)
                Case "colType" : .AppendOrderBy("s.SectionType", List.SortDescending)
                Case "colCriteria" : .AppendOrderBy("s.Criteria", List.SortDescending)
                Case "colEnabled" : .AppendOrderBy("s.Enabled", List.SortDescending)
                Case "colParent" : .AppendOrderBy("parent.Caption", List.SortDescending)
                Case "colCreated" : .AppendOrderBy("s.Syscreated", List.SortDescending)
                Case Else : .AppendOrderBy("s.Sysmodified", List.SortDescending)
            End Select
        End With

        Return conn.Query(qb)
    End Function
#End Region

End Class
