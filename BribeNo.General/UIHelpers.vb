' Fills a combo box from the BribeNoSupportedPages table: LoadSupportedPages queries the rows
' sorted by caption and then IsMaintScreen, and AddListItem turns each row into a selectable list
' item.
Imports Exact.Core
Imports Exact.Data
Imports Exact.Web.UI.Controls
Public Module UIHelpers
    Public Sub LoadSupportedPages(ByRef env As Exact.Core.Environment, ByRef cmb As Exact.Web.UI.Controls.ComboBox)
        Dim qb As New QueryBuilder(env.Connection)
        qb.Select = "ID, Caption, CaptionID, IsMaintScreen"
        qb.From = "BribeNoSupportedPages"
        qb.OrderBy = "Caption, IsMaintScreen"
        ' The result is indexed as (row, column) in Select order, so column 0 is ID, 1 Caption, 2
        ' CaptionID and 3 IsMaintScreen; a Nothing result adds no items.
        Dim arr As Object = env.Connection.Query(qb, Nothing, EDLQueryOptions.None, Nothing, -1)
        If arr IsNot Nothing Then
            Dim prevGroupID As Integer = -1
            For rowCnt As Integer = 0 To UBound(arr)
                ' After this step prevGroupID always equals the current row's IsMaintScreen value.
                If prevGroupID <> arr(rowCnt, 3) Then
                    prevGroupID = CInt(arr(rowCnt, 3))
                End If

                ' Rows with a non-zero IsMaintScreen get the suffix term 25319 with the text Edit,
                ' and rows with zero get no suffix.
                If prevGroupID <> 0 Then
                    cmb.ListItems.Add(AddListItem(CStr(arr(rowCnt, 0)), CInt(arr(rowCnt, 2)), CStr(arr(rowCnt, 1)), 25319, "Edit", ListItemStyles.Selectable))
                Else
                    cmb.ListItems.Add(AddListItem(CStr(arr(rowCnt, 0)), CInt(arr(rowCnt, 2)), CStr(arr(rowCnt, 1)), 0, "", ListItemStyles.Selectable))
                End If
            Next
        End If
    End Sub
    Private Function AddListItem(ByVal val As String, ByVal termID As Integer, ByVal termText As String, ByVal termSuffixID As Integer, ByVal termTextSuffix As String, ByVal listItemStyle As Exact.Web.UI.Controls.ListItemStyles) As Exact.Web.UI.Controls.ListItem
        ' A missing caption becomes an empty string.
        If termText Is Nothing Then termText = ""
        Return New Exact.Web.UI.Controls.ListItem With {
            .Value = val,
            .Caption = termText,
            .CaptionID = termID,
            .CaptionSuffix = termTextSuffix,
            .CaptionSuffixID = termSuffixID,
            .ListItemStyle = listItemStyle
        }
    End Function
End Module
