Public Module MultiSelectHelper
    ''' <summary>
    ''' The IDs in the storage form of a multi-select browse field (the IDs separated by commas). Nothing gives an empty list.
    ''' </summary>
    Public Function MultiSelectToInteger(ByVal value As Object) As List(Of Integer)
        Dim result As New List(Of Integer)
        If value Is Nothing Then Return result

        For Each part As String In CStr(value).Split(","c)
            Dim id As Integer
            If Integer.TryParse(part.Trim(), id) Then result.Add(id)
        Next
        Return result
    End Function
End Module
