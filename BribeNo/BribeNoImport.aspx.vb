' An admin page that imports section definitions from an uploaded XML file into BribeNoSections,
' over three postbacks: select a file, confirm which sections to import, then write them.
' Page_Load works out the step from two things: whether a file was posted and whether XML text
' from an earlier postback is in ViewState. HandleFileUpload then parses a new upload and keeps
' its text in ViewState, and HandleImport re-parses that text and imports the ticked rows.
' Definitions holds the parsed list for the current request and feeds both the confirmation list
' and the import.
Imports System.IO
Imports System.Text
Imports Exact.Common.Functions
Imports Exact.Common
Imports BribeNo.General
Imports Exact.Data
Imports Exact.Web.UI.Page
Imports Exact.Web.UI.Controls
Imports Exact.Core
Imports Exact.Repository
Imports System.Xml.Serialization

Public Class BribeNoImport
    Inherits Base

    Protected WithEvents ExactCSS As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Card As Global.Exact.Web.UI.Controls.CardControl
    Protected WithEvents hdr As Global.Exact.Web.UI.Controls.Header
    Protected WithEvents hbFavorite As Global.Exact.Web.UI.Controls.HeaderButton
    Protected WithEvents Buttons As Global.Exact.Web.UI.Controls.ButtonBar
    Protected WithEvents btnDisplay As Global.Exact.Web.UI.Controls.Button
    Protected WithEvents btnImport As Global.Exact.Web.UI.Controls.Button
    Protected WithEvents btnClose As Global.Exact.Web.UI.Controls.Button
    Protected WithEvents errmsg As Global.Exact.Web.UI.Controls.BCErrorMessages
    Protected WithEvents crImport As Global.Exact.Web.UI.Controls.CardRow
    Protected WithEvents ccImport As Global.Exact.Web.UI.Controls.CardColumn
    Protected WithEvents csImport As Global.Exact.Web.UI.Controls.CardSection
    Protected WithEvents cfFile As Global.Exact.Web.UI.Controls.CardField
    Protected WithEvents FileAttachment As Global.System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents clvConfirm As Global.Exact.Web.UI.Controls.CardListView
    Protected WithEvents lvConfirm As Global.Exact.Web.UI.Controls.ListView
    Protected WithEvents cCheck As Global.Exact.Web.UI.Controls.ListViewCheckBoxColumn

    Private PageKeys As New Collections.Generic.Dictionary(Of String, String)
    Private titlesuffix As String = ""
    Private ByteColumnInfo As New List(Of String)
    ''' <summary>
    ''' Page_Load recomputes this on every request, and HandleFileUpload or HandleImport may step it
    ''' back to an earlier state.
    ''' </summary>
    Private CurrentAction As PageActions = PageActions.SelectFile

    Private Enum PageActions
        SelectFile
        Confirm
        Import
    End Enum

    'we read the xml file to this list of sections
    Private Definitions As List(Of EasySection) = Nothing
    ''' <summary>
    ''' Raw XML text carried in ViewState between the confirm and import postbacks; a non-blank
    ''' value means the page is at the import step.
    ''' </summary>
    Private XMLFile As String
    Private uploadedFile As System.Web.HttpPostedFile = Nothing

    ''' <summary>
    ''' These properties are inherited from Base and are set during Init, so they are in place
    ''' before Page_Load runs.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        MultiBrowserSupport = True
        AppUserLicenseType = Exact.Common.UserLicenseType.SelfServe
        AppSecurityLevel = 10
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Non-admins are sent to AccessDenied before any upload or import work starts.
        If Not env.IsAdmin Then AccessDenied()

        Try
            ' A missing ViewState entry converts to Nothing, which IsNullOrWhiteSpace treats as
            ' blank, so a first visit falls through to SelectFile.
            XMLFile = CStr(ViewState("XMLFile"))

            If (FileAttachment.PostedFile IsNot Nothing) Then
                uploadedFile = FileAttachment.PostedFile
            End If

            ' Stored XML wins over a new upload. With XML in ViewState the step is Import, whether
            ' or not a file was also posted. With no XML and a posted 500-byte file it is Confirm.
            ' With neither it is SelectFile.
            If (uploadedFile Is Nothing OrElse uploadedFile.ContentLength = 0) AndAlso String.IsNullOrWhiteSpace(XMLFile) Then
                CurrentAction = PageActions.SelectFile
            Else
                If Not String.IsNullOrWhiteSpace(XMLFile) Then
                    CurrentAction = PageActions.Import
                ElseIf uploadedFile.ContentLength > 0 Then
                    CurrentAction = PageActions.Confirm
                Else
                    'ignore
                End If
            End If

            ' The controls are set for the derived step first, so the handlers below run against a
            ' page already laid out for it.
            InitUI()

            HandleFileUpload()
            ' HandleImport returns True for non-import steps, so the second test still re-runs
            ' InitUI for them. A successful import skips it, which leaves every section hidden and
            ' only the messages showing.
            If Not HandleImport() OrElse CurrentAction <> PageActions.Import Then
                ' HandleFileUpload may have set CurrentAction back to SelectFile, and HandleImport
                ' back to Confirm, so the controls are set again for that state.
                InitUI()
            End If
        Catch ex As Exception
            ' Any exception lands here, including malformed XML from the deserializer. The import
            ' button and the file row are hidden, so this postback cannot go on.
            errmsg.Mode = BCErrorMessages.BCErrorMessagesMode.Errors
            errmsg.Errors.Add(ex.Message)
            btnImport.Visible = False
            crImport.Visible = False
        End Try

    End Sub

    ''' <summary>
    ''' Maps the step to visibility. SelectFile shows the upload section and Display, Confirm shows
    ''' the check list and Import, and Import hides all four.
    ''' </summary>
    Private Sub InitUI()
        If CurrentAction = PageActions.SelectFile Then
            csImport.Visible = True
            clvConfirm.Visible = False
            btnDisplay.Visible = True
            btnImport.Visible = False
        ElseIf CurrentAction = PageActions.Confirm Then
            csImport.Visible = False
            clvConfirm.Visible = True
            btnDisplay.Visible = False
            btnImport.Visible = True
        Else
            csImport.Visible = False
            clvConfirm.Visible = False
            btnDisplay.Visible = False
            btnImport.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Acts only in the Confirm step: it reads the posted bytes, decodes them as UTF-8, parses them
    ''' and stores the text for the next postback. Each failure shows the same "nothing selected"
    ''' message and sends the page back to SelectFile.
    ''' </summary>
    Private Sub HandleFileUpload()
        If CurrentAction = PageActions.Confirm Then
            If uploadedFile Is Nothing OrElse uploadedFile.ContentLength = 0 Then
                errmsg.Mode = BCErrorMessages.BCErrorMessagesMode.Errors
                errmsg.Errors.Add(term.String(13926, "You haven't selected anything."))
                CurrentAction = PageActions.SelectFile
                Exit Sub
            End If

            Dim formStream As Stream = uploadedFile.InputStream
            ' The buffer is sized to the posted length, so a 2048-byte file gives indices 0 to
            ' 2047.
            Dim formData(0 To uploadedFile.ContentLength - 1) As Byte
            formStream.Read(formData, 0, uploadedFile.ContentLength)
            formStream.Close()

            Dim xml As String = New System.Text.UTF8Encoding().GetString(formData)

            If xml Is Nothing OrElse xml.Length = 0 Then
                errmsg.Mode = BCErrorMessages.BCErrorMessagesMode.Errors
                errmsg.Errors.Add(term.String(13926, "You haven't selected anything."))
                CurrentAction = PageActions.SelectFile
                Exit Sub
            End If

            ' Besides checking the content, this fills Definitions so lvConfirm_OnGetData can list
            ' the sections in this same request.
            Definitions = GetDefinitionsFromXML(xml)

            If Definitions Is Nothing OrElse Definitions.Count = 0 Then
                errmsg.Mode = BCErrorMessages.BCErrorMessagesMode.Errors
                errmsg.Errors.Add(term.String(13926, "You haven't selected anything."))
                CurrentAction = PageActions.SelectFile
                Exit Sub
            End If

            ' Once stored, later postbacks see non-blank XML, and Page_Load moves them to the
            ' Import step.
            ViewState.Add("XMLFile", xml)
            XMLFile = xml
        End If
    End Sub

    ''' <summary>
    ''' If CurrentAction is set to import, then handle the import here. Return true in case of success, false otherwise
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function HandleImport() As Boolean
        ' Returning True for other steps means Page_Load does not treat them as a failed import.
        If CurrentAction <> PageActions.Import Then
            Return True
        End If

        ' Page fields start fresh on each request, so the section list is rebuilt from the XML
        ' text kept in ViewState.
        Definitions = GetDefinitionsFromXML(XMLFile)

        ' An empty list or no check value counts as nothing selected. The step drops back to
        ' Confirm so the list is offered again.
        If Definitions Is Nothing OrElse Definitions.Count = 0 OrElse cCheck.Value Is Nothing Then
            errmsg.Mode = BCErrorMessages.BCErrorMessagesMode.Errors
            errmsg.Errors.Add(term.String(13926, "You haven't selected anything."))
            CurrentAction = PageActions.Confirm
            Return False
        End If

        Try
            ImportDefinitions(Definitions)
        Catch ex As Exception
            errmsg.Mode = BCErrorMessages.BCErrorMessagesMode.Errors
            errmsg.Errors.Add(ex.Message, True)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' The serializer is built from the List(Of EasySection) type, so the XML root must be in that
    ''' list's serialized shape. Malformed text throws here, and the exception reaches Page_Load's
    ''' handler.
    ''' </summary>
    Private Function GetDefinitionsFromXML(xml As String) As List(Of EasySection)
        Dim sections As New List(Of EasySection)
        Dim serializer As New XmlSerializer(sections.GetType)
        Dim reader As New StringReader(xml)
        sections = DirectCast(serializer.Deserialize(reader), List(Of EasySection))
        reader.Close()

        Return sections
    End Function

    ''' <summary>
    ''' Compares each ticked value with the section's GUID in string form. A section is imported
    ''' only when its ID string is among the ticked rows.
    ''' </summary>
    Private Function DoImportID(DefID As Guid) As Boolean
        For Each ID As Object In cCheck.Value
            If ID = DefID.ToString() Then
                Return True
            End If
        Next

        Return False
    End Function

    Private Sub ImportDefinitions(ByRef Definitions As List(Of EasySection))
        If Definitions Is Nothing OrElse Definitions.Count = 0 Then Exit Sub

        titlesuffix = String.Format(" ({0} {1})", env.FormatDateTime(DateTime.Now, DateTimeFormat.Date), env.FormatDateTime(DateTime.Now, DateTimeFormat.Time))

        'add new adminsettings with specific order
        Dim importedIDs As New List(Of Object)

        ' Pass 1 writes sections with an empty ParentSectionID and pass 2 writes the rest, so a
        ' parent in the same file is written before its children. Each section qualifies for
        ' exactly one pass.
        For m As Integer = 1 To 2
            For Each t As EasySection In Definitions

                'import all parents first
                'When available, keep the current id and id in XML
                If Not DoImportID(t.ID) Then Continue For
                If m = 1 AndAlso t.ParentSectionID <> Guid.Empty Then Continue For
                If m = 2 AndAlso t.ParentSectionID = Guid.Empty Then Continue For

                ' Each section gets its own transaction. A failure rolls back, records the caption
                ' and message, and moves on, so one bad section does not stop the others.
                Dim transaction As EDLTransaction = conn.CreateTransaction(IsolationLevel.ReadUncommitted)
                Try
                    ImportOneDefinition(t)
                    importedIDs.Add(t.ID)
                    transaction.Commit()
                Catch ex As Exception
                    transaction.Rollback()
                    errmsg.Errors.Add(term.String(t.CaptionID, t.Caption) & ":<br />" & ex.Message, True)
                End Try
            Next
        Next

        ' The success message and links appear only if no error was recorded in either pass. If
        ' even one section failed, only the errors are shown, though the sections committed before
        ' it stay committed.
        If errmsg.Errors.Count > 0 Then
            errmsg.Mode = BCErrorMessages.BCErrorMessagesMode.Errors
        Else
            errmsg.Mode = BCErrorMessages.BCErrorMessagesMode.Message
            errmsg.Errors.Add(term.String(36782, "All data imported successfully"))
            For Each t As EasySection In Definitions
                If importedIDs.Contains(t.ID) Then
                    ' Links follow the file's order and cover only sections that committed.
                    errmsg.Errors.Add(String.Format("<a href=""{0}"">{1}</a>", GetEditURL(t.ID), term.String(t.CaptionID, t.Caption)), True)
                End If
            Next

            If ByteColumnInfo IsNot Nothing AndAlso ByteColumnInfo.Count > 0 Then
                errmsg.Errors.Add("")
                For Each s As String In ByteColumnInfo
                    errmsg.Errors.Add(s)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Edits the row with the file's ID if it exists, otherwise adds one with that same ID.
    ''' Importing the same file twice therefore overwrites rows instead of duplicating them.
    ''' </summary>
    Private Sub ImportOneDefinition(ByRef Def As EasySection)
        Try
            Dim bc As New Exact.Repository.BusinessComponent(env, "BribeNoSections")

            If Not ScriptDefinitionExists(Def.ID) Then
                bc.AddNew()
                bc.Prop("ID").Value = Def.ID
            Else
                bc.Edit(Def.ID)
            End If

            bc.Prop("Caption").Value = Def.Caption
            bc.Prop("CaptionID").Value = Def.CaptionID
            bc.Prop("PageID").Value = Def.PageID
            bc.Prop("Script").Value = Def.Script
            bc.Prop("Enabled").Value = Def.Enabled
            bc.Prop("Description").Value = Def.Description
            bc.Prop("RoleIDs").Value = Def.RoleID
            bc.Prop("Criteria").Value = Def.Criteria
            bc.Prop("CaptionXML").Value = Def.CaptionXML

            ' Only "S" and "T" are kept; any other value, for example blank or "X", is stored as
            ' "S".
            If Def.SectionType = "S" OrElse Def.SectionType = "T" Then
                bc.Prop("SectionType").Value = Def.SectionType
            Else
                bc.Prop("SectionType").Value = "S"
            End If

            ' An empty parent is not written, so a top-level section being edited keeps whatever
            ' parent value the row already has.
            If Def.ParentSectionID <> Guid.Empty Then
                bc.Prop("ParentSectionID").Value = Def.ParentSectionID
            End If

            bc.Prop("DisplayOrder").Value = Def.DisplayOrder

            bc.Update()
            bc = Nothing
        Catch ex As Exception
            ' The caption prefix lets the caller tell which section failed.
            Throw New Exception(term.ConstructTerm(Def.CaptionID, Def.Caption) & ":" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the ID in BribeNoSections and treats any non-Nothing result as an existing row.
    ''' </summary>
    Private Function ScriptDefinitionExists(ID As Guid) As Boolean
        Dim qb As New QueryBuilder(conn)
        qb.Select = "ID"
        qb.From = "BribeNoSections"
        qb.AppendWhereParameter("ID")
        Dim r As Object = conn.Query(qb, ID)
        Return r IsNot Nothing
    End Function

    ''' <summary>
    ''' Builds a link to BribeNoSection.aspx for the given section ID.
    ''' </summary>
    Private Function GetEditURL(ID As Guid) As String
        Dim u As New UrlCreator(env)
        u.Ref = "BribeNoSection.aspx"
        u.Add("BCAction", 1)
        u.Add("ID", ID.ToString)
        Return u.ToString
    End Function

    ''' <summary>
    ''' Lists the sections parsed in this request, each row pre-ticked with its GUID string as the
    ''' value that DoImportID later matches. Sections that already exist show as an edit link with a
    ''' check mark, and new ones show a plain caption with a blank cell.
    ''' </summary>
    Protected Sub lvConfirm_OnGetData(sender As Object, e As EventArgs)
        If Definitions Is Nothing OrElse Definitions.Count = 0 Then Exit Sub

        Dim c As Integer = 0

        With lvConfirm

            For Each Def As EasySection In Definitions

                ' The row index c counts up from 0, one per section.
                .RowStart(c)

                cCheck.RowCellCheck(True, Def.ID.ToString)

                If ScriptDefinitionExists(Def.ID) Then
                    .RowCellRef(term.String(Def.CaptionID, Def.Caption), GetEditURL(Def.ID))
                    .RowCellCheck(1)
                Else
                    .RowCellTerm(Def.CaptionID, Def.Caption)
                    .RowCellSpace(1)
                End If

                .RowEnd()

                c = c + 1
            Next

        End With
    End Sub

End Class
