Imports System.Web
Imports Exact.Common
Imports BribeNo.General

''' <summary>
''' After the page loads, adds configured script sections to it: each section passes a role and a
''' criteria check on the current record, and its script, with {{Property}} tags filled from that
''' record, is rendered in a card section or a tab page.
''' </summary>
Public Class EasyScript
    Inherits Exact.Web.UI.Page.ApplicationExtensionBase

#Region "Private Declarations"

#Region "Enums"

    ''' <summary>
    ''' Column positions in the rows GetSections reads; the order must match its Select list, where
    ''' RoleID reads s.RoleIDs.
    ''' </summary>
    Private Enum Fields
        ID
        Caption
        CaptionID
        CaptionXML
        Script
        RoleID
        Criteria
        SectionType
        ParentSectionID
        ShowCaption
    End Enum

    ''' <summary>
    ''' Column positions in the single row GetPageInfo reads, in the order of its Select list.
    ''' </summary>
    Private Enum PageInfoFields
        ID
        DefaultColumn
        DefaultRow
        IsMaintScreen
        TableName
        KeyColumn
        KeyInputField
        BusinessComponent
    End Enum

    ''' <summary>
    ''' One {{...}} occurrence: Tag includes the braces, PropName is the text between them, and
    ''' NeedsEscaping marks a tag enclosed in matching quotes.
    ''' </summary>
    Private Class ParameterInfo
        Public Property Tag As String
        Public Property PropName As String
        Public Property NeedsEscaping As Boolean
    End Class

    Private Class PageInfo
        Public Property ID As Guid
        Public Property DefaultColumn As String
        Public Property DefaultRow As String
        Public Property IsMaintScreen As Boolean
        Public Property TableName As String
        Public Property KeyColumn As String
        Public Property KeyInputField As String
        Public Property BusinessComponent As String
    End Class

    ''' <summary>
    ''' One BribeNoSections row; a type "T" row is a tab strip whose child "S" rows are gathered in
    ''' Sections, which stays Nothing for other types.
    ''' </summary>
    Private Class DisplaySections
        Public Property ID As Guid
        Public Property Caption As String
        Public Property CaptionID As Integer
        Public Property CaptionXML As String
        Public Property ShowCaption As Boolean
        Public Property Script As String
        Public Property RoleIDs As List(Of Integer) = New List(Of Integer)
        Public Property Criteria As String
        Public Property SectionType As String
        Public Property ParentSectionID As Guid
        Public Property Sections As List(Of DisplaySections) = Nothing
    End Class

#End Region

    ''' <summary>
    ''' Set by CheckLicense before any section is built; when True only the first rendered section
    ''' or tab page is kept.
    ''' </summary>
    Private InDemoMode As Boolean = False
    ''' <summary>
    ''' Key of the current record; Nothing when the page has no key field or no value is given, and
    ''' then every section with criteria is hidden.
    ''' </summary>
    Private KeyValue As Object = Nothing

#End Region

#Region "Overrides"

    Public Overrides Sub AfterLoad()
        MyBase.AfterLoad()

        EasyScriptHandler()

    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Demo mode is off only for the valid and expire-soon outcomes; a missing, foreign, expired or
    ''' not yet valid key turns it on.
    ''' </summary>
    Private Sub CheckLicense()

        Dim lic As New License
        Dim licFile As BribeNo.General.LicenseFile = Nothing

        If Not lic.HasValidLicense(Me.env, Me.conn, licFile) Then
            InDemoMode = True
        Else
            InDemoMode = False
        End If

    End Sub

    ''' <summary>
    ''' KeyValue must be set before sections are filtered, as ShowSection and ProcessScript read it,
    ''' and the licence must be checked before any section is built.
    ''' </summary>
    Private Sub EasyScriptHandler()
        Dim PageInfo As PageInfo = GetPageInfo()

        If PageInfo Is Nothing Then Exit Sub
        ' With neither a target column nor a target row configured, nothing is rendered.
        If String.IsNullOrWhiteSpace(PageInfo.DefaultColumn) AndAlso String.IsNullOrWhiteSpace(PageInfo.DefaultRow) Then Exit Sub

        Dim Sections As List(Of DisplaySections) = GetSections(PageInfo)

        If Sections Is Nothing OrElse Sections.Count = 0 Then Exit Sub

        'Check for keyvalue
        If PageInfo.KeyInputField IsNot Nothing Then
            ' The key input control's value wins; the query-string parameter of the same name is
            ' used only when that control is absent or holds no value.
            Dim inp As Exact.Web.UI.Controls.InputField = TryCast(Me.page.FindControl(PageInfo.KeyInputField), Exact.Web.UI.Controls.InputField)

            If inp IsNot Nothing AndAlso inp.Value IsNot Nothing Then
                KeyValue = inp.Value
            Else
                KeyValue = Me.page.Request.QueryString(PageInfo.KeyInputField)
            End If
        End If
        'Check License
        CheckLicense()

        'Find element to insert scripted sections into
        'Here we'll find a row and put everything into the first column of the row.
        'Option: If a DefaultColumn is defined we'll just put it in there.
        Dim col As Exact.Web.UI.Controls.CardColumn = Nothing
        ' DefaultColumn takes precedence over DefaultRow; a target that is not found is logged and
        ' nothing is added.
        If Not String.IsNullOrWhiteSpace(PageInfo.DefaultColumn) Then
            col = TryCast(Me.page.FindControl(PageInfo.DefaultColumn), Exact.Web.UI.Controls.CardColumn)

            If col Is Nothing Then
                Me.env.LogError(HttpContext.Current, PageInfo.DefaultColumn & " not found.")
                Exit Sub
            End If
        ElseIf PageInfo.DefaultRow IsNot Nothing Then
            Dim row As Exact.Web.UI.Controls.CardRow = TryCast(Me.page.FindControl(PageInfo.DefaultRow), Exact.Web.UI.Controls.CardRow)

            If row Is Nothing Then
                Me.env.LogError(HttpContext.Current, PageInfo.DefaultRow & " not found.")
                Exit Sub
            End If

            ' Only the first CardColumn among the row's direct children is used.
            For Each c In row.Controls
                col = TryCast(c, Exact.Web.UI.Controls.CardColumn)

                If col IsNot Nothing Then
                    Exit For
                End If
            Next

            If col Is Nothing Then
                Me.env.LogError(HttpContext.Current, "CardColumn in row " & PageInfo.DefaultRow & " not found.")
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        ' Refilled by GetCaption for each shown section, so nothing carries over from the previous
        ' one.
        Dim caption As String = ""
        Dim captionID As Integer = 0

        ' A row whose type is neither "S" nor "T" adds nothing.
        For Each Section In Sections
            If IsUserInRole(Section.RoleIDs) AndAlso ShowSection(Section.Criteria, PageInfo.TableName, PageInfo.KeyColumn) Then
                GetCaption(Section, caption, captionID)
                If Section.SectionType = "S" Then
                    col.Controls.Add(GetCardSection(PageInfo, Section, InDemoMode, caption, captionID))
                    ' Demo mode stops after the first section actually added; a tab strip that
                    ' returns Nothing does not count, so the next section is tried.
                    If InDemoMode Then
                        Exit For
                    End If
                ElseIf Section.SectionType = "T" Then
                    Dim tstr As Exact.Web.UI.Controls.CardTabSection = GetTabStrip(PageInfo, Section, InDemoMode, caption, captionID)

                    If tstr IsNot Nothing Then
                        col.Controls.Add(tstr)

                        If InDemoMode Then
                            Exit For
                        End If
                    End If
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Starts from the stored caption and term ID; an entry in CaptionXML for the user's language
    ''' replaces the text and sets the ID to 0, e.g. ("Notes", 1234) becomes ("Notizen", 0).
    ''' </summary>
    Private Sub GetCaption(ByRef section As DisplaySections, ByRef sCaption As String, ByRef iCaptionID As Integer)
        sCaption = section.Caption
        iCaptionID = section.CaptionID

        'Check if there is a more specific Term for the user's language
        If Not String.IsNullOrWhiteSpace(section.CaptionXML) Then
            Dim CaptionList As List(Of SectionCaption) = GetCaptionFromXML(section.CaptionXML)

            If CaptionList IsNot Nothing AndAlso CaptionList.Count > 0 Then
                If CaptionList.Exists(Function(x) x.LanguageCode = env.Term.Language) Then
                    ' Two entries with the same LanguageCode make SingleOrDefault throw, and
                    ' nothing in this class catches it.
                    sCaption = CaptionList.SingleOrDefault(Function(x) x.LanguageCode = env.Term.Language).Description
                    iCaptionID = 0
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Wraps the processed script in a Literal inside a card field without a label; control IDs are
    ''' a prefix plus the GUID in "N" form, 32 hex digits.
    ''' </summary>
    Private Function GetCardSection(ByRef pInfo As PageInfo, ByRef Section As DisplaySections, InDemoMode As Boolean, sCaption As String, iCaptionID As Integer) As Exact.Web.UI.Controls.CardSection
        Dim sGuid As String

        sGuid = Section.ID.ToString("N")

        If InDemoMode Then
            ' A fresh GUID on each request in demo mode, so these control IDs change every time.
            sGuid = System.Guid.NewGuid.ToString("N")
        End If

        Dim cs As Exact.Web.UI.Controls.CardSection = New Exact.Web.UI.Controls.CardSection With {
            .ID = "cs" & sGuid,
            .Caption = Me.term.String(iCaptionID, sCaption),
            .CaptionID = 0
            }

        If InDemoMode Then
            ' CaptionID is already 0 here, so term.String receives the resolved caption before the
            ' demo marks are added.
            cs.Caption = "DEMO MODUS" & " - " & Me.term.String(cs.CaptionID, cs.Caption) & " - DEMO MODUS"
            cs.CaptionID = 0
        End If

        Dim cf As Exact.Web.UI.Controls.CardField = New Exact.Web.UI.Controls.CardField With {
            .ID = "cf" & sGuid,
            .ShowLabel = False
        }

        ' A Literal passes its text through, so the script renders as markup and script, not as
        ' encoded text.
        Dim lit As System.Web.UI.WebControls.Literal = New System.Web.UI.WebControls.Literal With {
            .ID = "lit" & sGuid,
            .Text = ProcessScript(Section.Script, pInfo)
        }

        cf.Controls.Add(lit)
        cs.Controls.Add(cf)

        Return cs
    End Function
    ''' <summary>
    ''' Returns Nothing when no child section passes the role and criteria checks, so the caller
    ''' adds nothing for it.
    ''' </summary>
    Private Function GetTabStrip(ByRef pInfo As PageInfo, ByRef TabSection As DisplaySections, InDemoMode As Boolean, sCaption As String, iCaptionID As Integer) As Exact.Web.UI.Controls.CardTabSection
        Dim sGuid As String

        sGuid = TabSection.ID.ToString("N")

        ' Unlike GetCardSection, caption and term ID are passed on unresolved, and demo mode keeps
        ' the section's own GUID.
        Dim cts As Exact.Web.UI.Controls.CardTabSection = New Exact.Web.UI.Controls.CardTabSection With {
            .ID = "cts" & sGuid,
            .Caption = sCaption,
            .CaptionID = iCaptionID,
            .ShowHeader = TabSection.ShowCaption,
            .ShowAddTab = False
        }
        Dim ts As New Exact.Web.UI.Controls.TabStrip With {
            .ID = "ts" & sGuid,
            .Visible = True,
            .ShowCheckbox = False
        }
        Dim count As Integer = 0

        For Each section In TabSection.Sections               'Loop through all possible sections
            If IsUserInRole(section.RoleIDs) AndAlso ShowSection(section.Criteria, pInfo.TableName, pInfo.KeyColumn) Then
                count = count + 1
                ' sCaption and iCaptionID are ByVal, so overwriting them for each tab page leaves
                ' the caller and the tab section caption unchanged.
                GetCaption(section, sCaption, iCaptionID)

                sGuid = section.ID.ToString("N")

                Dim tp As Exact.Web.UI.Controls.TabPage = New Exact.Web.UI.Controls.TabPage With {
                    .ID = "tp" & sGuid,
                    .Caption = sCaption,
                    .CaptionID = iCaptionID,
                    .Visible = True,
                    .Page = Me.page,
                    .Checked = True,
                    .ShowDelete = False
                }
                tp.Value = tp.ID

                If InDemoMode Then
                    tp.Caption = "DEMO MODUS" & " - " & Me.term.String(tp.CaptionID, tp.Caption) & " - DEMO MODUS"
                    tp.CaptionID = 0
                End If

                Dim lit As System.Web.UI.WebControls.Literal = New System.Web.UI.WebControls.Literal With {
                .ID = "lit" & sGuid,
                .Text = ProcessScript(section.Script, pInfo)
                }
                tp.Controls.Add(lit)
                ts.ListItems.Add(tp)

                If InDemoMode Then
                    Exit For
                End If
            End If
        Next

        If count > 0 Then
            cts.Controls.Add(ts)
            Return cts
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' With no key, tags become SysGet('Name') calls on a maintenance screen and stay as they are
    ''' elsewhere; with a key, each occurrence is filled from the business component opened on it.
    ''' </summary>
    Private Function ProcessScript(sOriginalScript As String, ByRef pInfo As PageInfo) As String
        If String.IsNullOrWhiteSpace(sOriginalScript) Then Return ""
        Dim sOutputScript As String = sOriginalScript
        Dim sValue As String
        Dim ParameterList As List(Of ParameterInfo)

        If KeyValue Is Nothing Then
            sOutputScript = sOutputScript.Replace("{{KeyValue}}", "")
        Else
            sOutputScript = sOutputScript.Replace("{{KeyValue}}", HttpUtility.HtmlEncode(CStr(KeyValue)))
        End If

        ' Parameters come from the original script; its {{KeyValue}} tags are skipped, so only
        ' property tags remain, in script order.
        ParameterList = GetParametersFromScript(sOriginalScript)

        If ParameterList Is Nothing OrElse ParameterList.Count = 0 Then Return sOutputScript

        If KeyValue Is Nothing Then
            If pInfo.IsMaintScreen Then
                For Each param In ParameterList
                    ' E.g. {{Name}} becomes SysGet('Name'); Replace changes every copy at once, so
                    ' later duplicate entries find nothing left.
                    sValue = String.Format("SysGet('{0}')", param.PropName)
                    sOutputScript = sOutputScript.Replace(param.Tag, sValue)
                Next
            End If
        Else
            Dim bc As New Exact.Repository.BusinessComponent(env, pInfo.BusinessComponent)
            ' searchFrom moves past each inserted value, so entries replace successive
            ' occurrences: in "{{A}} '{{A}}'" with value x, the first replaces at 0 and sets
            ' searchFrom to 1, the second finds the quoted tag at 3.
            Dim searchFrom As Integer = 0

            Try
                'Set the key
                bc.Edit(KeyValue, Exact.Repository.ERLockMode.None, Exact.Repository.EREditOptions.NoReadTransaction)

                For Each param In ParameterList
                    ' An unknown, Nothing or empty property gives an empty string, as do enum and
                    ' table properties below.
                    If bc.Props.Contains(param.PropName) AndAlso bc.Prop(param.PropName).Value IsNot Nothing AndAlso Not bc.Prop(param.PropName).IsEmpty Then
                        If bc.Prop(param.PropName).BasicType = Exact.Repository.ERBasicType.Enum OrElse bc.Prop(param.PropName).BasicType = Exact.Repository.ERBasicType.Table Then
                            sValue = ""
                        ElseIf bc.Prop(param.PropName).BasicType = Exact.Repository.ERBasicType.Boolean Then
                            ' True gives "1" and False "0"; Guids below take the braced "B" form.
                            sValue = IIf(CType(bc.Prop(param.PropName).Value, Boolean), 1, 0)
                        ElseIf bc.Prop(param.PropName).BasicType = Exact.Repository.ERBasicType.DateTime Then
                            sValue = env.FormatDateTime(bc.Prop(param.PropName).Value)
                        ElseIf bc.Prop(param.PropName).BasicType = Exact.Repository.ERBasicType.Guid Then
                            sValue = System.Guid.Parse(bc.Prop(param.PropName).Value.ToString).ToString("B")
                        ElseIf bc.Prop(param.PropName).BasicType = Exact.Repository.ERBasicType.String Then
                            sValue = CType(bc.Prop(param.PropName).Value, String)
                        ElseIf bc.Prop(param.PropName).BasicType = Exact.Repository.ERBasicType.Single Then
                            ' Single, Integer and Int64 all pass 2 as the decimals argument to
                            ' FormatNumber.
                            sValue = env.FormatNumber(bc.Prop(param.PropName).Value, 2)
                        ElseIf bc.Prop(param.PropName).BasicType = Exact.Repository.ERBasicType.Integer Then
                            sValue = env.FormatNumber(bc.Prop(param.PropName).Value, 2)
                        ElseIf bc.Prop(param.PropName).BasicType = Exact.Repository.ERBasicType.Int64 Then
                            sValue = env.FormatNumber(bc.Prop(param.PropName).Value, 2)
                        Else
                            sValue = bc.Prop(param.PropName).Value
                        End If
                    Else
                        sValue = ""
                    End If

                    ' Quoted tags get JavaScript string escaping without added quotes, as the
                    ' script supplies them; all other tags are HTML-encoded.
                    If param.NeedsEscaping Then
                        sValue = HttpUtility.JavaScriptStringEncode(sValue)
                    Else
                        sValue = HttpUtility.HtmlEncode(sValue)
                    End If

                    'Each occurrence has its own entry, in script order, so only the next one is replaced, in the encoding of its own place
                    Dim pos As Integer = sOutputScript.IndexOf(param.Tag, searchFrom)
                    ' A tag not found from searchFrom on is left in place, and searchFrom stays
                    ' where it was.
                    If pos > -1 Then
                        sOutputScript = sOutputScript.Remove(pos, param.Tag.Length).Insert(pos, sValue)
                        searchFrom = pos + sValue.Length
                    End If
                Next

            Catch ex As Exception
                ' On any failure the error is logged and every remaining tag is removed; values
                ' inserted before the failure stay.
                Me.env.LogError(HttpContext.Current, ex.Message)
                For Each param In ParameterList
                    sOutputScript = sOutputScript.Replace(param.Tag, "")
                Next
            End Try
        End If

        Return sOutputScript
    End Function
    ''' <summary>
    ''' Yields one entry per "{{" that has a later "}}", in script order; e.g. "n='{{Name}}'" gives
    ''' Tag "{{Name}}", PropName "Name" and NeedsEscaping True.
    ''' </summary>
    Private Function GetParametersFromScript(s As String) As List(Of ParameterInfo)
        Dim result As New List(Of ParameterInfo)
        Dim SearchIndex As Integer

        SearchIndex = s.IndexOf("{{")

        Do While SearchIndex > -1
            Dim EndPos As Integer = s.IndexOf("}}", SearchIndex)

            If EndPos > -1 Then
                'extract variable
                Dim tmp As String = s.Substring(SearchIndex, EndPos - SearchIndex + 2)
                Dim pi As New ParameterInfo With {
                    .Tag = tmp,
                    .PropName = tmp.Substring(2, tmp.Length - 4),
                    .NeedsEscaping = False
                }

                ' Both neighbours must be the same quote, so a tag at the string's start or end,
                ' or one between ' and ", counts as unquoted.
                If SearchIndex > 0 Then
                    If (s.Substring(SearchIndex - 1, 1) = "'" AndAlso EndPos + 2 < s.Length AndAlso s.Substring(EndPos + 2, 1) = "'") OrElse
                       (s.Substring(SearchIndex - 1, 1) = """" AndAlso EndPos + 2 < s.Length AndAlso s.Substring(EndPos + 2, 1) = """") Then
                        pi.NeedsEscaping = True
                    End If
                End If

                If pi.PropName <> "KeyValue" Then
                    result.Add(pi)
                End If

                ' The next search starts one character after this "{{", so a "{{" inside a tag
                ' starts another entry.
                SearchIndex = s.IndexOf("{{", SearchIndex + 1)
            Else
                ' An unclosed "{{" ends the scan with no further entries.
                SearchIndex = -1
            End If
        Loop


        Return result
    End Function
    ''' <summary>
    ''' The XML root must be ArrayOfSectionCaption; other text makes Deserialize throw
    ''' InvalidOperationException.
    ''' </summary>
    Private Function GetCaptionFromXML(xml As String) As List(Of SectionCaption)
        Dim serializer As System.Xml.Serialization.XmlSerializer
        Dim result As New List(Of SectionCaption)
        Dim stringReader As IO.StringReader

        serializer = New System.Xml.Serialization.XmlSerializer(result.GetType)
        stringReader = New IO.StringReader(xml)
        result = serializer.Deserialize(stringReader)
        stringReader.Close()

        Return result
    End Function
    ''' <summary>
    ''' True for an empty list, or when the user holds any one of the listed roles.
    ''' </summary>
    Private Function IsUserInRole(ByRef RoleIDs As List(Of Integer)) As Boolean

        If RoleIDs.Count > 0 Then
            For Each Role In RoleIDs
                If env.IsUserInRole(Role) Then
                    Return True
                End If
            Next

            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Shows the section when the criteria are blank, or when a one-row query on the current record
    ''' with the criteria added finds a row; no key, no row or a query error hides it.
    ''' </summary>
    Private Function ShowSection(Criteria As String, TableName As String, KeyColumn As String) As Boolean
        If String.IsNullOrWhiteSpace(Criteria) Then Return True

        If KeyValue Is Nothing Then Return False

        Dim qb As Exact.Data.QueryBuilder = New Exact.Data.QueryBuilder(Me.conn)
        Dim trans As Exact.Data.EDLTransaction
        Dim tmp As Object

        ' Semicolons are removed, then the criteria are appended to the where clause as written.
        Criteria = Criteria.Replace(";", "")

        qb.Top = 1
        qb.Select = "1"
        qb.From = TableName & " (nolock)"
        ' Parameter 1 is bound to KeyValue; e.g. Orders, OrderID and "Status = 'A'" ask whether
        ' that order has status A.
        qb.AppendWhereParameter(KeyColumn, 1)
        qb.AppendWhereUnsecure(Criteria)

        ' Rolled back in Finally, also after an early Return.
        trans = Me.conn.CreateTransaction(System.Data.IsolationLevel.ReadUncommitted)

        Try
            tmp = conn.Query(qb, KeyValue, Exact.Data.EDLQueryOptions.ExecuteScalar)

            ' Nothing means no row matched.
            If tmp Is Nothing Then
                Return False
            End If

        Catch ex As Exception
            Return False
        Finally
            trans.Rollback()
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Tab strips are read first, so a tab-strip parent is in the list before its children; a child
    ''' whose parent is not found is dropped.
    ''' </summary>
    Private Function GetSections(ByRef pInfo As PageInfo) As List(Of DisplaySections)
        Dim qb As Exact.Data.QueryBuilder = New Exact.Data.QueryBuilder(Me.conn)
        Dim tmp As Object
        Dim result As List(Of DisplaySections)

        qb.Select = "s.ID, s.Caption, s.CaptionID, s.CaptionXML, s.Script, s.RoleIDs, s.Criteria, s.SectionType, s.ParentSectionID, s.ShowCaption"
        qb.From = "BribeNoSections s"
        qb.AppendWhereParameter("s.PageID", 1)
        qb.AppendWhere("s.Enabled", 1)
        qb.OrderBy = "case when s.SectionType = 'T' then 1 else 2 end, s.DisplayOrder, s.Caption"

        tmp = Me.conn.Query(qb, pInfo.ID)
        ' No rows gives Nothing, which EasyScriptHandler treats like an empty list.
        If tmp Is Nothing Then Return Nothing
        result = New List(Of DisplaySections)

        For i = 0 To UBound(tmp)
            Dim ParentSection As New DisplaySections

            With ParentSection
                .ID = New Guid(tmp(i, Fields.ID).ToString)
                .Caption = tmp(i, Fields.Caption)
                .CaptionID = tmp(i, Fields.CaptionID)
                .CaptionXML = tmp(i, Fields.CaptionXML)
                .Script = tmp(i, Fields.Script)
                ' A Nothing column gives an empty list, which shows the section to every user.
                .RoleIDs = MultiSelectHelper.MultiSelectToInteger(tmp(i, Fields.RoleID))
                .Criteria = tmp(i, Fields.Criteria)
                .SectionType = tmp(i, Fields.SectionType)
                ' A null parent becomes Guid.Empty, which marks a root-level row.
                If tmp(i, Fields.ParentSectionID) Is Nothing Then
                    .ParentSectionID = Guid.Empty
                Else
                    .ParentSectionID = New Guid(tmp(i, Fields.ParentSectionID).ToString)
                End If
                If .SectionType = "T" AndAlso .Sections Is Nothing Then
                    .Sections = New List(Of DisplaySections)
                End If
                .ShowCaption = tmp(i, Fields.ShowCaption)
            End With

            If ParentSection.SectionType = "S" AndAlso ParentSection.ParentSectionID <> Guid.Empty Then
                For Each item In result
                    If item.ID = ParentSection.ParentSectionID Then
                        item.Sections.Add(ParentSection)
                        Exit For
                    End If
                Next
            Else
                result.Add(ParentSection)
            End If
        Next

        Return result
    End Function
    ''' <summary>
    ''' Nothing when no row matches the page's AppName; SingleRecord makes the result a single row
    ''' indexed by PageInfoFields.
    ''' </summary>
    Private Function GetPageInfo() As PageInfo
        Dim qb As Exact.Data.QueryBuilder = New Exact.Data.QueryBuilder(Me.conn)
        Dim tmp As Object
        Dim Result As PageInfo = Nothing

        qb.Select = "ID, DefaultColumn, DefaultRow, IsMaintScreen, TableName, KeyColumn, KeyInputField, BusinessComponent"
        qb.From = "BribeNoSupportedPages"
        qb.AppendWhereParameter("ASPXPage", 1)

        tmp = Me.conn.Query(qb, Me.page.AppName, Exact.Data.EDLQueryOptions.ReadOnlyTransaction Or Exact.Data.EDLQueryOptions.SingleRecord)

        If tmp IsNot Nothing Then
            Result = New PageInfo()

            Result.ID = Guid.Parse(tmp(PageInfoFields.ID).ToString)
            Result.BusinessComponent = tmp(PageInfoFields.BusinessComponent)
            Result.DefaultColumn = tmp(PageInfoFields.DefaultColumn)
            Result.DefaultRow = tmp(PageInfoFields.DefaultRow)
            Result.IsMaintScreen = tmp(PageInfoFields.IsMaintScreen)
            Result.KeyColumn = tmp(PageInfoFields.KeyColumn)
            Result.KeyInputField = tmp(PageInfoFields.KeyInputField)
            Result.TableName = tmp(PageInfoFields.TableName)
        End If

        Return Result
    End Function

#End Region

End Class
