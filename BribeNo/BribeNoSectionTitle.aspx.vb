' Edits a section's title once per installed language. Page_Load builds the language names first,
' then GetData loads the section and its captions, because GetData's fallback walks that language
' list. InitUI runs next because it reads the captions GetData prepared. The current language's
' title is edited in the Caption field. Every other language gets a text input named txtLanguage
' plus its code, and SaveData reads those inputs back from the posted form before serializing the
' whole list to the CaptionXML column.
Imports Exact.Web.UI
Imports Exact.Web.UI.Controls
Imports Exact.Repository
Imports Exact.Core
Imports Exact.Common
Imports Exact.Data
Imports BribeNo.General
Imports System.Collections.Generic
Imports System.IO
Imports System.Xml.Serialization

Partial Class BribeNoSectionTitle
    Inherits Page.Base


    ' List with captions
    Dim SectionCaptions As List(Of SectionCaption)
    ' Sorted list by languages
    Dim dicLanguage As New SortedList(Of String, String)

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Non-admins get a read-only view: the save button is hidden and their postbacks are never
        ' saved.
        [ReadOnly] = Not (env.IsAdmin)
        ' Get all languages
        InitLanguages()

        ' A missing ID or a missing record both end in access denied, before any UI is built.
        If SectionID.Value Is Nothing OrElse GetData() = False Then AccessDenied()

        If [ReadOnly] Then btnSave.Visible = False

        InitUI()

        If IsPostBack AndAlso Not [ReadOnly] Then
            If SaveData() Then
                If IsModal Then
                    AppendStartUpScript("window.parent.SysCloseModalPopup();")
                Else
                    RedirectClient("BribeNoSection.aspx?BCAction=1&ID=" & SectionID.Value, True)
                End If
            End If
        End If
        ' Resetting the flag means a removal confirmation only affects the postback that carried
        ' it.
        RemoveTranslation.Value = 0
    End Sub
    ''' <summary>
    ''' Init available languages
    ''' </summary>
    Private Sub InitLanguages()
        Dim langDesr As String

        ' Each label is the description plus the native name in brackets when one exists, such as
        ' "German (Deutsch)".
        For Each lang As Language In term.Languages
            langDesr = lang.Description
            If String.IsNullOrEmpty(lang.NativeDescription) = False Then
                langDesr &= " (" & lang.NativeDescription & ")"
            End If
            ' SortedList.Add throws on a duplicate language code.
            dicLanguage.Add(lang.Code, langDesr)
        Next
    End Sub
    Private Sub InitUI()
        hdr.Caption = "Easy Script - " & term.String(10189, "Title") & ": " & term.String(21600, "Translated")
        hdr.CaptionID = 0
        ' This lookup relies on GetData having added an entry for the current language.
        Caption.Value = SectionCaptions.SingleOrDefault(Function(x) x.LanguageCode = env.Term.Language).Description
        ' The current language must be among term.Languages, or the dictionary lookup throws.
        CaptionCurrentLanguage.Caption = term.String(37209, "in") & " <i>" & dicLanguage.Item(env.Term.Language) & "</i>"
    End Sub

    ''' <summary>
    ''' Get data of the section
    ''' </summary>
    Private Function GetData() As Boolean
        Dim qb As New QueryBuilder(conn)
        qb.Select = "Caption, CaptionID, CaptionXML"
        qb.From = "BribeNoSections"
        qb.AppendWhereParameter("ID", 1)

        ' SectionID fills the single parameter, and the result holds the columns in Select order.
        Dim result = conn.Query(qb, SectionID.Value, EDLQueryOptions.SingleRecord, Nothing, -1)
        If result Is Nothing Then Return False
        ' Default text
        Dim defaultCaption As String = result(0)
        Dim captionID As Integer = 0
        ' A null CaptionID keeps the value 0.
        If Not result(1) Is Nothing Then captionID = result(1)
        Dim captionXML As String = result(2)
        If String.IsNullOrWhiteSpace(captionXML) = False Then
            SectionCaptions = GetCaptionFromXML(captionXML)
        End If
        ' With no stored XML, or an empty list, each installed language starts from its term
        ' translation of captionID, falling back to the stored Caption.
        If SectionCaptions Is Nothing OrElse SectionCaptions.Count = 0 Then
            SectionCaptions = New List(Of SectionCaption)
            For Each lang In dicLanguage
                Dim langterm As New Exact.Core.Term(env, lang.Key, term.SystemLanguage, True)
                SectionCaptions.Add(New SectionCaption With {.Description = langterm.String(captionID, defaultCaption), .LanguageCode = lang.Key})
            Next
        End If
        ' A current language installed after the captions were saved starts from the main title.
        If Not SectionCaptions.Exists(Function(x) x.LanguageCode = env.Term.Language) Then SectionCaptions.Add(New SectionCaption With {.Description = term.String(captionID, defaultCaption), .LanguageCode = env.Term.Language})
        Return True
    End Function
    ''' <summary>
    ''' Save title data
    ''' </summary>
    Private Function SaveData() As Boolean
        ' Without a caption list there is nothing to save, so the missing-languages error is shown
        ' instead.
        If SectionCaptions Is Nothing OrElse SectionCaptions.Count = 0 Then
            Caption.ValidationError = term.ConstructTerm(20005, "Missing", 8720, ":Languages")
            Return False
        End If

        ' The posted field is read directly from the form, so the value typed on this postback is
        ' the one used.
        Caption.Value = Request.Form("Caption")

        ' Validate
        If String.IsNullOrWhiteSpace(Caption.Value) Then
            Caption.Valid = False
            Caption.ValidationError = term.ConstructTerm(1795, "Mandatory", 10189, ":Title")
            errMsg.Errors.Add(Caption.ValidationError)
            Return False
        End If

        ' Confirmed removal drops every per-language caption and keeps only the main title.
        If RemoveTranslation.Value = 1 Then
            ' If delete is confirmed then only save Caption
            Dim bc As New BusinessComponent(env, "BribeNoSections")
            bc.Edit(SectionID.Value, ERLockMode.Exclusive, EREditOptions.None)
            bc.Prop("CaptionXML").Value = Nothing
            bc.Prop("Caption").Value = Caption.Value
            bc.Prop("CaptionID").Value = 0
            bc.Update(False)
            Return True
        Else
            ' The current language has no input of its own, so its entry is overwritten from
            ' Caption just below.
            For Each scaption In SectionCaptions
                scaption.Description = Request.Form($"txtLanguage{scaption.LanguageCode}")
            Next

            If SectionCaptions.Exists(Function(x) x.LanguageCode = env.Term.Language) Then
                SectionCaptions.SingleOrDefault(Function(x) x.LanguageCode = env.Term.Language).Description = Caption.Value
            End If

            ' Serialization or update failures are listed in errMsg, and SaveData returns False so
            ' the page stays open.
            Try
                Dim xml = GetXMLFromCaption(SectionCaptions)
                Dim bc As New BusinessComponent(env, "BribeNoSections")
                bc.Edit(SectionID.Value, ERLockMode.Exclusive, EREditOptions.None)
                bc.Prop("CaptionXML").Value = xml
                bc.Prop("Caption").Value = Caption.Value
                bc.Prop("CaptionID").Value = 0
                bc.Update(False)
            Catch ex As Exception
                errMsg.Errors.Add(ex.Message)
                If ex.InnerException IsNot Nothing Then errMsg.Errors.Add(ex.InnerException.Message)
                Return False
            End Try
        End If

        Return True
    End Function

    ''' <summary>
    ''' Get language description list by xml
    ''' </summary>
    Private Function GetCaptionFromXML(ByVal xml As String) As list(Of SectionCaption)
        Dim captions As New List(Of SectionCaption)
        ' Uses the same List(Of SectionCaption) type as GetXMLFromCaption, so stored XML reads
        ' back into the same shape.
        Dim xmlS As New XmlSerializer(captions.GetType())
        Dim stringReader As New StringReader(xml)
        captions = CType(xmlS.Deserialize(stringReader), List(Of SectionCaption))
        stringReader.Close()

        Return captions
    End Function
    ''' <summary>
    ''' Prepare xml based on language description list
    ''' </summary>
    Private Function GetXMLFromCaption(ByRef Captions As List(Of SectionCaption)) As String
        Dim stringWriter As New StringWriter()
        Dim xmlS As New XmlSerializer(Captions.GetType())
        xmlS.Serialize(stringWriter, Captions)
        Dim xml = stringWriter.ToString()
        stringWriter.Close()
        Return xml
    End Function
    ''' <summary>
    ''' Fill list of language descriptions
    ''' </summary>
    Protected Sub lstLanguages_OnGetData() Handles lstLanguages.GetData
        With lstLanguages
            Dim iRow As Integer = 0
            ' The current language is edited in the Caption field, so it is left out here, and the
            ' rows are sorted by code.
            For Each row In SectionCaptions.Where(Function(x) x.LanguageCode <> env.Term.Language).OrderBy(Function(x) x.LanguageCode)
                .RowStart(iRow)
                ' A code that is no longer installed still gets a row, labelled with the code and
                ' an empty name.
                .RowCell($"{row.LanguageCode} - {If(dicLanguage.ContainsKey(row.LanguageCode), dicLanguage(row.LanguageCode), "")}", "", True)
                ' The input name must match the txtLanguage key read in SaveData, and HtmlEncode
                ' keeps quotes in a description from breaking the value attribute.
                .RowCell($"<input type=""text"" class=""saveHistory Text"" name=""txtLanguage{row.LanguageCode}"" id=""txtLanguage{row.LanguageCode}"" value=""{Server.HtmlEncode(row.Description)}"" size=""50"" onblur=""SysInputOnBlur(this)"" onfocus=""SysInputOnFocus(this);"">", "", False)
                .RowEnd()
            Next row
        End With
    End Sub

End Class
