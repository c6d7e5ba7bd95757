Imports System.Linq
Imports System.Text
Imports Exact.Common
Imports Exact.Core
Imports Exact.Data
Imports Exact.Web.UI

''' <summary>
''' Code-behind for a modal wizard whose hidden field PageMode picks one of four snippet builders.
''' Editable rows are re-read from the posted form on every request. On a generate postback, the
''' resulting HTML or JavaScript is handed back to the opener window.
''' </summary>
Public Class BribeNoSectionWizard
  Inherits Exact.Web.UI.Page.Base

  ''' <summary>
  ''' Shared prefixes for the monitor row inputs. The renderer and GetMonitorItemsData both append
  ''' the row ID to these, so posted values are read back under the names they were written with.
  ''' </summary>
  Private Const NAME_TXT_MONITORID As String = "txtMonitorID"
  Private Const NAME_TXT_MONITORURL As String = "txtMonitorURL"
  Private Const NAME_TXT_MONITORTITLE As String = "txtMonitorTitle"

  ''' <summary>
  ''' Set at the start of each Page_Load from the PageMode hidden field. Every other method branches
  ''' on it, so it must be set before InitUI runs.
  ''' </summary>
  Private mPageMode As PageModes
  ''' <summary>
  ''' Filled only in Buttons mode, by InitUI. It stays Nothing in other modes, which the list
  ''' handler and GenerateScript_Buttons treat the same as an empty list.
  ''' </summary>
  Private ButtonItems As List(Of ButtonData) = Nothing
  ''' <summary>
  ''' Filled only in MonitorReplace mode, by InitUI, and treated like ButtonItems when Nothing.
  ''' </summary>
  Private MonitorItems As List(Of MonitorData) = Nothing

  Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
    MultiBrowserSupport = True
    AppSecurityLevel = 10
    AppUserLicenseType = Exact.Common.UserLicenseType.Professional
  End Sub

  Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    mPageMode = CType(PageMode.Value, PageModes)
    ' The wizard works only as a modal popup that has both a mode and a target page ID. Every
    ' later query reads PageID.Value.
    If Not IsModal OrElse mPageMode = PageModes.NotSet OrElse PageID.Value Is Nothing Then
      AccessDenied()
    End If

    ' Row lists are rebuilt here from the hidden fields DeleteLineID and AddLine. That has to
    ' happen before those fields are cleared at the end of this method.
    InitUI()

    Dim script As String = ""
    If IsPostBack Then
      ' Generate is 1 only on the submit that asks for output. A False result leaves the popup
      ' open with the messages in errMsg.
      If Generate.Value = 1 AndAlso GenerateScript(script) Then
        Dim preparedScript = Exact.Core.Tools.JavaScriptEncode(script)
        ' The encoded snippet is stored as a string literal in the parent's returnValue, and the
        ' popup is then closed.
        AppendStartUpScript("window.parent.returnValue = '" & preparedScript & "'; window.parent.SysCloseModalPopup();")
      End If
    End If

    ' These are one-shot flags. Clearing them here means the next postback does not delete, add or
    ' generate again unless the client sets them again.
    Generate.Value = 0
    DeleteLineID.Value = 0
    AddLine.Value = 0
  End Sub

  Private Sub InitUI()
    hdr.Caption = "Easy Script - " & term.String(8343, "Add") & ": "
    If mPageMode = PageModes.EasyList Then
      hdr.Caption &= "Easy List"
    ElseIf mPageMode = PageModes.Buttons Then
      hdr.Caption &= term.String(22116, "Buttons")
    ElseIf mPageMode = PageModes.MonitorAdd Then
      hdr.Caption &= term.ConstructTerm(225, "Monitor", 8343, ":Add")
    ElseIf mPageMode = PageModes.MonitorReplace Then
      hdr.Caption &= term.ConstructTerm(225, "Monitor", 23780, ":Replace")
    Else
      hdr.Caption &= "NOT SET"
    End If
    hdr.CaptionID = 0

    ' All mode panels and the add button are hidden first, so exactly one panel is visible for any
    ' known mode. In NotSet mode none is visible.
    crPropertyBrowser.Visible = False
    crEasyList.Visible = False
    crButtons.Visible = False
    crMonitor.Visible = False
    crMonitorReplace.Visible = False
    btnAdd.Visible = False

    If mPageMode = PageModes.EasyList Then
      crEasyList.Visible = True

    ElseIf mPageMode = PageModes.Buttons Then
      crButtons.Visible = True
      btnAdd.Visible = True
      btnAdd.CaptionSuffix = ":Button"
      btnAdd.CaptionSuffixID = 176
      ' Loading the rows here makes them available both to the list's GetData handler and to
      ' GenerateScript_Buttons later in the same request.
      ButtonItems = GetButtonData()

    ElseIf mPageMode = PageModes.MonitorAdd Then
      crMonitor.Visible = True

    ElseIf mPageMode = PageModes.MonitorReplace Then
      crMonitorReplace.Visible = True
      btnAdd.Visible = True
      ' In MonitorReplace mode the add button reuses the suffix mechanism with a composed term.
      ' CaptionSuffixID is 0 because the suffix is already translated text.
      btnAdd.CaptionSuffix = ":" & term.ConstructTerm(225, "Monitor", 23780, "Replace")
      btnAdd.CaptionSuffixID = 0

      MonitorItems = GetMonitorItemsData()

    End If

  End Sub

  ''' <summary>
  ''' Dispatches on mPageMode. The ByRef script is only filled when the chosen builder returns True.
  ''' An unknown mode returns True with script left empty.
  ''' </summary>
  Private Function GenerateScript(ByRef script As String) As Boolean
    If mPageMode = PageModes.EasyList Then
      Return GenerateScript_EasyList(script)

    ElseIf mPageMode = PageModes.Buttons Then
      Return GenerateScript_Buttons(script)

    ElseIf mPageMode = PageModes.MonitorAdd Then
      Return GenerateScript_Monitor_Add(script)

    ElseIf mPageMode = PageModes.MonitorReplace Then
      Return GenerateScript_Monitor_Replace(script)

    Else
      Return True
    End If

  End Function

  Private Function GenerateScript_EasyList(ByRef script As String) As Boolean
    If bfEasyList.Value Is Nothing Then
      bfEasyList.Valid = False
      bfEasyList.ValidationError = term.ConstructTerm(1795, "Mandatory", 0, ":East List")
      errMsg.Errors.Add(bfEasyList.ValidationError)
      Return False
    End If

    Dim qb As New QueryBuilder(conn)
    qb.Top = 1
    qb.Select = "ID, IsNull(RequestComments, '')"
    qb.From = "Absences"
    qb.AppendWhere("ID", bfEasyList.Value)
    Dim Data As Object = conn.Query(qb, Nothing, EDLQueryOptions.SingleRecord)

    If Data Is Nothing Then
      errMsg.Errors.Add("Easy List data could not be read.")
      Return False
    End If

    ' An empty key field stops generation. GetKeyInputField has already logged its own error in
    ' that case.
    Dim KeyInputField As String = GetKeyInputField()
    If String.IsNullOrWhiteSpace(KeyInputField) Then
      Return False
    End If

    Dim filter As String = Data(1).ToString.ToUpper
    Dim Parameters As List(Of String) = New List(Of String)
    ' Parameters are detected in sequence, P1, P2 and so on, on the upper-cased text. The scan
    ' stops at the first missing number, so P1 and P3 without P2 yields only P1.
    For i As Integer = 1 To 99
      Dim curParam As String = "@P" & i.ToString
      If filter.IndexOf(curParam) > -1 Then
        Parameters.Add("P" & i.ToString)
      Else
        Exit For
      End If
    Next

    Dim result As New StringBuilder
    Dim getData As String = ""
    Dim divName As String = ""
    Dim EmbedHTML As String = ""
    If EasyListType.Value = 1 Then
      EmbedHTML = "&noheader=1"
    End If

    Dim parameterStr As String = ""
    Dim closingQuote As String = "'"

    result.AppendLine("<script type=""text/javascript"">")
    result.AppendLine("$(document).ready(function() { ")


    ' Only the first parameter is bound to the {{KeyValue}} placeholder; later ones are emitted
    ' empty. Each pass extends parameterStr. With P1 and P2 it becomes "&P1=' + P1 + '&P2=' + P2",
    ' and closingQuote is emptied because the URL then ends in a variable rather than inside a
    ' literal.
    For Each strPar In Parameters
      If parameterStr.Length = 0 Then
        result.AppendLine("  var " & strPar & " = '{{KeyValue}}';")
      Else
        result.AppendLine("  var " & strPar & " = ''; // TODO check parameter")
      End If
      closingQuote = ""
      parameterStr = String.Format("{0}{3}&{1}=' + {2}", parameterStr, strPar, strPar, If(parameterStr.Length = 0, "", " + '"))
    Next

    ' With no parameters this ends in "&js=1'" and the quote closes the literal. With parameters
    ' it ends in "+ P1;". EmbedHTML still holds "&noheader=1" or "" at this point and is reused as
    ' the HTML element further down.
    result.AppendLine("  var Url = 'CSEasyList.aspx?ID=" & Data(0).ToString & "&js=1" & EmbedHTML & parameterStr & closingQuote & ";")

    ' "[[getdata]]" and "[[htmlelement]]" are placeholders. They are filled at the end, once the
    ' element name is known.
    result.AppendLine("  [[getdata]]")
    result.AppendLine("});")
    result.AppendLine("</script>")
    result.AppendLine("[[htmlelement]]")

    ' Braces and hyphens are stripped from the record ID so it can form an HTML id. For example,
    ' "{AB-12}" becomes "AB12", giving "iframeELAB12".
    Dim divID As String = Data(0).ToString.Replace("{", "").Replace("}", "").Replace("-", "")
    ' Type 1 points an iframe at the full page with no header. Type 2 loads only the #List_Header
    ' fragment into a div. Any other type leaves both placeholders replaced by empty text.
    If EasyListType.Value = 1 Then
      divName = String.Format("iframeEL{0}", divID)
      getData = "$('#" & divName & "').attr('src', Url);"
      EmbedHTML = "<iframe STYLE=""width: 99%; height: 300px;"" id=""" & divName & """ frameborder=""0""></iframe>"
    ElseIf EasyListType.Value = 2 Then
      divName = String.Format("divEL{0}", divID)
      getData = "$('#" & divName & "').load(Url + ' #List_Header', '', function() { $(this).html(); });"
      EmbedHTML = "<div STYLE=""width: 99%;"" id=""" & divName & """></div>"
    End If


    script = result.ToString.Replace("[[htmlelement]]", EmbedHTML).Replace("[[getdata]]", getData)

    Return True
  End Function

#Region " Buttons "
  ''' <summary>
  ''' Rebuilds the button rows from posted fields txtButtonTitle1 to txtButtonTitle99. Rows with a
  ''' blank title and the row whose number equals DeleteLineID are dropped. The survivors are
  ''' renumbered from 1, so deleting row 2 of 3 turns row 3 into row 2. A first GET starts with one
  ''' blank row.
  ''' </summary>
  Private Function GetButtonData() As List(Of ButtonData)
    Dim result = New List(Of ButtonData)
    If IsPostBack Then
      Dim curID = 1
      For i = 1 To 99
        If DeleteLineID.Value = i Then
          'Deleted Row
          DeleteLineID.Value = 0
        Else
          Dim curTitle = Request.Form("txtButtonTitle" & i.ToString)
          If Not String.IsNullOrWhiteSpace(curTitle) Then
            Dim curURL = Request.Form("txtButtonURL" & i.ToString)
            Dim curJavaScript = Request.Form("txtButtonJavaScript" & i.ToString)
            Dim ButtonItem = New ButtonData() With {.ID = curID, .Title = curTitle, .URL = curURL, .JavaScript = curJavaScript}
            result.Add(ButtonItem)
            curID += 1
          End If
        End If
      Next

      ' A blank row is appended only when AddLine is set and fewer than 99 rows were kept. This
      ' keeps row numbers inside the 1 to 99 range that the loop above reads back.
      If AddLine.Value <> 0 And curID < 99 Then
        'Add new line
        result.Add(New ButtonData() With {.ID = curID, .Title = "", .URL = "", .JavaScript = ""})
      End If

    Else
      'Start with empty line
      result.Add(New ButtonData() With {.ID = 1, .Title = "", .URL = "", .JavaScript = ""})
    End If
    Return result
  End Function

  Protected Sub lstButtons_OnGetData() Handles lstButtons.GetData
    If ButtonItems Is Nothing OrElse ButtonItems.Count = 0 Then
      Exit Sub
    End If

    ' Each row's inputs are named from the row ID, for example "txtButtonURL2". This matches what
    ' GetButtonData reads on the next postback. The cross icon stores the row ID in DeleteLineID
    ' and submits.
    With lstButtons
      Dim myRow As Integer = 0
      For Each item In ButtonItems

        .RowStart(myRow)

        .RowCell(GetInputTypeText(item.ID, "txtButtonTitle", item.Title, 25))
        .RowCell(GetInputTypeText(item.ID, "txtButtonURL", item.URL, 75) & " " & GetAddPropertyPrimaryKeyButton(item.ID, "btnURLAdd", $"txtButtonURL{item.ID}"))
        .RowCell(GetInputTypeMemo(item.ID, "txtButtonJavaScript", item.JavaScript) & " " & GetAddPropertyPrimaryKeyButton(item.ID, "btnJSAdd", $"txtButtonJavaScript{item.ID}"))

        Dim strDelete As String = $"<img src=""images/cross.svg"" alt=""X"" title=""{term.String(16636, "Delete")}"" onClick=""SysSetValue('DeleteLineID', {item.ID}); SysSubmit(1);"" style=""cursor: pointer;"" />"
        .RowCell(strDelete)

        .RowEnd()

        myRow += 1
      Next
    End With
  End Sub

  ''' <summary>
  ''' Validates and renders the buttons as static HTML. A row with a title but neither a URL nor
  ''' JavaScript fails the whole generation. Rows without a title are ignored.
  ''' </summary>
  Private Function GenerateScript_Buttons(ByRef script As String) As Boolean
    If ButtonItems Is Nothing OrElse ButtonItems.Count = 0 Then
      errMsg.Errors.Add(term.ConstructTerm(1795, "Mandatory", 22116, ":Buttons"))
      Return False
    End If

    Dim CheckedItems = New List(Of ButtonData)
    For Each item In ButtonItems
      If Not String.IsNullOrWhiteSpace(item.Title) Then
        If String.IsNullOrWhiteSpace(item.URL) AndAlso String.IsNullOrWhiteSpace(item.JavaScript) Then
          errMsg.Errors.Add(term.ConstructTerm(1795, "Mandatory", 0, ":URL/JavaScript"))
          Return False
        End If

        CheckedItems.Add(item)

      End If
    Next

    If CheckedItems.Count = 0 Then
      errMsg.Errors.Add(term.ConstructTerm(1795, "Mandatory", 22116, ":Buttons"))
      Return False
    End If

    Dim newScript As StringBuilder = New StringBuilder
    ' The "N" format gives 32 hex digits without hyphens. This makes the bar and button ids unique
    ' for each generated snippet.
    Dim strGuid As String = Guid.NewGuid().ToString("N")
    Dim btnBarID = "btnBar" & strGuid

    ' Alignment 2 floats the inner bar to the right. Any other value uses the default bar layout.
    If ButtonsAlignment.Value = 2 Then
      newScript.AppendLine("<div class=""exButtonBar"" style=""width: 100% !important;"">")
      newScript.AppendLine($"<div id=""{btnBarID}"" style=""margin-left: auto !important; margin-right: 20px !important; width: fit-content; float: right !important;"">")
    Else
      newScript.AppendLine($"<div class=""exButtonBar"">")
      newScript.AppendLine($"<div id=""{btnBarID}"">")
    End If

    For Each item In CheckedItems
      newScript.AppendLine($"<button id=""btn{strGuid}_{item.ID}"" class=""exButton"" type=""button"" onclick=""{item.OnClick}"" onmouseout=""this.className='exButton'"" onmouseover=""this.className='exButtonOver'"" onmousedown=""this.className='exButtonDown'"" style=""vertical-align:middle;""><span class=""buttonLabel"">{item.Title}</span></button>")
    Next

    newScript.AppendLine("</div>")
    newScript.AppendLine("</div>")

    script = newScript.ToString
    Return True
  End Function

#End Region

#Region " Monitor Replace "

  ''' <summary>
  ''' Builds a fixed card monitor with two items, each linking to BribeNos.aspx. It is attached to a
  ''' CardColumn and given this Page before being rendered to an HTML string.
  ''' </summary>
  Private Function GenerateScript_Monitor_Add(ByRef script As String) As Boolean

    Dim CardMonitor1 = New Exact.Web.UI.Controls.CardMonitor With {.ID = "csMonitor2"}
    CardMonitor1.Caption = "Monitor"
    CardMonitor1.CaptionID = 225
    CardMonitor1.ShowHeader = False
    CardMonitor1.ControlStyle = Exact.Web.UI.Controls.CardMonitor.ControlStyles.DeskWebIntegration

    Dim CardMonitorItem1 = New Exact.Web.UI.Controls.CardMonitorItem With {.ID = "cmiTest1"}
    CardMonitorItem1.Caption = "Test 1"
    CardMonitorItem1.CaptionID = 0
    CardMonitorItem1.StandardImage = Exact.Web.Standard.MonitorImage.Employee
    CardMonitorItem1.HRef = "BribeNos.aspx"
    CardMonitor1.Controls.Add(CardMonitorItem1)

    Dim CardMonitorItem2 = New Exact.Web.UI.Controls.CardMonitorItem With {.ID = "cmiTest2"}
    CardMonitorItem2.Caption = "Test 2"
    CardMonitorItem2.CaptionID = 0
    CardMonitorItem2.StandardImage = Exact.Web.Standard.MonitorImage.AbsenceReasons
    CardMonitorItem2.HRef = "BribeNos.aspx"
    CardMonitor1.Controls.Add(CardMonitorItem2)


    Dim curParent As System.Web.UI.Control = New Controls.CardColumn()
    curParent.Controls.Add(CardMonitor1)
    curParent.Page = Me.Page
    script = CreateControl(CardMonitor1)

    Return True
  End Function

  ''' <summary>
  ''' Mirrors GetButtonData for monitor rows. A row is kept only if it has a monitor ID plus a URL
  ''' or a title. Deletion, renumbering and the 99-row cap work the same way.
  ''' </summary>
  Private Function GetMonitorItemsData() As List(Of MonitorData)
      Dim result = New List(Of MonitorData)
      If IsPostBack Then
        Dim curID = 1
        For i = 1 To 99
          If DeleteLineID.Value = i Then
            'Deleted Row
            DeleteLineID.Value = 0
          Else
            Dim curMonitorID = Request.Form(NAME_TXT_MONITORID & i.ToString)
            If Not String.IsNullOrWhiteSpace(curMonitorID) Then
              Dim curURL = Request.Form(NAME_TXT_MONITORURL & i.ToString)
              Dim curTitle = Request.Form(NAME_TXT_MONITORTITLE & i.ToString)
              If Not String.IsNullOrWhiteSpace(curURL) OrElse Not String.IsNullOrWhiteSpace(curTitle) Then
                Dim MonitorItem = New MonitorData() With {.ID = curID, .MonitorID = curMonitorID, .URL = curURL, .Title = curTitle}
                result.Add(MonitorItem)
                curID += 1
              End If
            End If
          End If
        Next

        If AddLine.Value <> 0 And curID < 99 Then
          'Add new line
          result.Add(New MonitorData() With {.ID = curID, .MonitorID = "", .URL = "", .Title = ""})
        End If

      Else
        'Start with empty line
        result.Add(New MonitorData() With {.ID = 1, .MonitorID = "", .URL = "", .Title = ""})
      End If
      Return result

  End Function


  Protected Sub lstMonitorReplace_OnGetData() Handles lstMonitorReplace.GetData
    If MonitorItems Is Nothing OrElse MonitorItems.Count = 0 Then
      Exit Sub
    End If

    ' Only the replace list is wired to this handler. Any other mode reaching it throws.
    Dim lst As Controls.ListView

    If mPageMode = PageModes.MonitorReplace Then
      lst = lstMonitorReplace
    Else
      Throw New NotImplementedException
    End If

    With lst
      Dim myRow As Integer = 0
      For Each item In MonitorItems

        .RowStart(myRow)

        ' The input names come from the shared constants plus the row ID, which ties each rendered
        ' field to GetMonitorItemsData's reads.
        .RowCell(GetInputTypeText(item.ID, NAME_TXT_MONITORID, item.MonitorID, 50))
        .RowCell(GetInputTypeText(item.ID, NAME_TXT_MONITORURL, item.URL, 100) & " " & GetAddPropertyPrimaryKeyButton(item.ID, "btntxtMonitorURL", $"{NAME_TXT_MONITORURL}{item.ID}"))
        .RowCell(GetInputTypeText(item.ID, NAME_TXT_MONITORTITLE, item.Title, 100) & " " & GetAddPropertyPrimaryKeyButton(item.ID, "btntxtMonitorTitle", $"{NAME_TXT_MONITORTITLE}{item.ID}"))

        Dim strDelete As String = $"<img src=""images/cross.svg"" alt=""X"" title=""{term.String(16636, "Delete")}"" onClick=""SysSetValue('DeleteLineID', {item.ID}); SysSubmit(1);"" style=""cursor: pointer;"" />"
        .RowCell(strDelete)

        .RowEnd()

        myRow += 1
      Next
    End With
  End Sub

  ''' <summary>
  ''' Emits a ready handler that, for each kept row, rewrites the href of every anchor and the HTML
  ''' of every span inside the element with the given monitor ID. A blank URL or title leaves that
  ''' part untouched.
  ''' </summary>
  Private Function GenerateScript_Monitor_Replace(ByRef script As String) As Boolean
    If MonitorItems Is Nothing OrElse MonitorItems.Count = 0 Then
      errMsg.Errors.Add(term.ConstructTerm(1795, "Mandatory", 35024, ":Monitor Items"))
      Return False
    End If


    ' This repeats the filter GetMonitorItemsData applies. A list holding only the blank starter
    ' row therefore ends up empty and is rejected below.
    Dim CheckedItems = New List(Of MonitorData)
    For Each item In MonitorItems
      If Not String.IsNullOrWhiteSpace(item.MonitorID) Then
        If Not String.IsNullOrWhiteSpace(item.URL) OrElse Not String.IsNullOrWhiteSpace(item.Title) Then
          CheckedItems.Add(item)
        End If
      End If
    Next


    If CheckedItems.Count = 0 Then
      errMsg.Errors.Add(term.ConstructTerm(1795, "Mandatory", 35024, ":Monitor Items"))
      Return False
    End If

    Dim newScript As StringBuilder = New StringBuilder
    newScript.AppendLine("<script type=""text/javascript"">")
    newScript.AppendLine("$(document).ready(function() { ")

    For Each item In CheckedItems
      If Not String.IsNullOrWhiteSpace(item.URL) Then
        newScript.AppendLine("  $('#" & item.MonitorID & "').find('a').attr('href', '" & item.URL & "');")
      End If
      If Not String.IsNullOrWhiteSpace(item.Title) Then
        newScript.AppendLine("  $('#" & item.MonitorID & "').find('span').html('" & item.Title & "');")
      End If
    Next

    newScript.AppendLine("});")
    newScript.AppendLine("</script>")

    script = newScript.ToString
    Return True

  End Function
#End Region

#Region " Privates "

  ''' <summary>
  ''' Renders a control tree into a string through an HtmlTextWriter over a StringBuilder. The Page
  ''' is assigned before rendering.
  ''' </summary>
  Private Function CreateControl(ByVal inputField As System.Web.UI.Control) As String
    Dim strInputField As New StringBuilder
    Dim strWriter As New System.IO.StringWriter(strInputField)
    Dim output As New System.Web.UI.HtmlTextWriter(strWriter)
    inputField.Page = Me.Page
    inputField.RenderControl(output)
    Return strInputField.ToString
  End Function

  Private Function GetInputTypeText(ID As Integer, Name As String, Value As String, Size As String) As String
    ' Name and ID are concatenated for both name and id, for example "txtButtonTitle3". The value
    ' is HTML-encoded so posted text can be shown back safely inside the attribute.
    Return $"<input type=""text"" class=""saveHistory Text"" name=""{Name}{ID}"" id=""{Name}{ID}"" value=""{Server.HtmlEncode(Value)}"" size=""{Size}"" onblur=""SysInputOnBlur(this)"" onfocus=""SysInputOnFocus(this);"">"
  End Function

  Private Function GetInputTypeMemo(ID As Integer, Name As String, Value As String) As String
    Return $"<textarea name=""{Name}{ID}"" id=""{Name}{ID}"" class=""saveHistory"" rows=""3"" style=""width:100%;vertical-align:middle;"">{Server.HtmlEncode(Value)}</textarea>"
  End Function

  ''' <summary>
  ''' Renders a button that calls AddPrimaryKeyProperty with the target input's name and the literal
  ''' "{{KeyValue}}". This is the same placeholder the easy-list snippet binds its first parameter
  ''' to.
  ''' </summary>
  Private Function GetAddPropertyPrimaryKeyButton(ID As Integer, Name As String, InputElementName As String) As String
    Dim strAddCaption As String = term.ConstructTerm(8343, "Add", 0, ":ID")
    Dim KeyValue As String = "{{KeyValue}}"
    Return $"<button id=""{Name}{ID}"" class=""exButtonSave"" type=""button"" onclick=""AddPrimaryKeyProperty('{InputElementName}', '{KeyValue}');"" onmouseout=""this.className='exButtonSave'"" onmouseover=""this.className='exButtonSaveOver'"" onmousedown=""this.className='exButtonDown'"" title=""{strAddCaption}"" style=""vertical-align:middle;""><span class=""buttonLabel"">{strAddCaption}</span></button>"
  End Function

#End Region

  ''' <summary>
  ''' Reads KeyInputField from BribeNoSupportedPages as a scalar, with PageID.Value as the query
  ''' argument for the ID filter. When no row is found it logs an error and returns "".
  ''' </summary>
  Private Function GetKeyInputField() As String
    Dim qbPage As New QueryBuilder(conn)
    qbPage.Select = "KeyInputField"
    qbPage.From = "BribeNoSupportedPages"
    qbPage.AppendWhereParameter("ID", 1)
    Dim PageData As Object = conn.Query(qbPage, PageID.Value, EDLQueryOptions.ExecuteScalar)
    If PageData Is Nothing Then
      errMsg.Errors.Add("Page data could not be read.")
      PageData = ""
    End If

    Return CStr(PageData)
  End Function

  ''' <summary>
  ''' Reads IsMaintScreen with the same query pattern and returns the comparison with 0 as the text
  ''' "True" or "False".
  ''' </summary>
  Private Function GetIsMaintScreen() As String
    Dim qbPage As New QueryBuilder(conn)
    qbPage.Select = "IsMaintScreen"
    qbPage.From = "BribeNoSupportedPages"
    qbPage.AppendWhereParameter("ID", 1)
    Dim PageData As Object = conn.Query(qbPage, PageID.Value, EDLQueryOptions.ExecuteScalar)
    If PageData Is Nothing Then
      errMsg.Errors.Add("Page data could not be read.")
      PageData = ""
    End If

    Return CStr(PageData <> 0)
  End Function

  ''' <summary>
  ''' Same lookup pattern as GetKeyInputField, returning the BusinessComponent column or "" after
  ''' logging an error.
  ''' </summary>
  Private Function GetKeyBusinessComponentName() As String
    Dim qbPage As New QueryBuilder(conn)
    qbPage.Select = "BusinessComponent"
    qbPage.From = "BribeNoSupportedPages"
    qbPage.AppendWhereParameter("ID", 1)
    Dim PageData As Object = conn.Query(qbPage, PageID.Value, EDLQueryOptions.ExecuteScalar)
    If PageData Is Nothing Then
      errMsg.Errors.Add("Page data could not be read.")
      PageData = ""
    End If

    Return CStr(PageData)
  End Function

  ''' <summary>
  ''' Values follow in sequence from EasyList = 1, so Buttons is 2, MonitorAdd is 3 and
  ''' MonitorReplace is 4. They must match what the client writes into PageMode.
  ''' </summary>
  Private Enum PageModes
    NotSet = 0
    EasyList = 1
    Buttons
    MonitorAdd
    MonitorReplace
  End Enum

  Private Class ButtonData
    Public Property ID As Integer
    Public Property Title As String
    Public Property URL As String
    Public Property JavaScript As String
    ''' <summary>
    ''' A URL takes precedence over JavaScript. When both are blank, the button shows an alert
    ''' rather than doing nothing.
    ''' </summary>
    Public ReadOnly Property OnClick() As String
      Get
        If Not String.IsNullOrWhiteSpace(URL) Then
          Return $"SysButton(event, '{URL}');"

        ElseIf Not String.IsNullOrWhiteSpace(JavaScript) Then
          Return JavaScript

        Else
          Return "alert('Missing');"
        End If
      End Get
    End Property

  End Class

  ''' <summary>
  ''' One posted row in MonitorReplace mode. ID is the renumbered row position, and MonitorID is the
  ''' element id the generated jQuery targets.
  ''' </summary>
  Private Class MonitorData

    Public Property ID As Integer
    Public Property MonitorID As String
    Public Property URL As String
    Public Property Title As String

  End Class

End Class
