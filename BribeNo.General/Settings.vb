''' <summary>
''' Version and file name helpers of the add-on.
''' </summary>
Public Class Settings

    ''' <summary>
    ''' The version of the add-on, as shown on the licence page.
    ''' </summary>
    Public Shared Function GetVersion() As String
        Return GetType(Settings).Assembly.GetName().Version.ToString()
    End Function

    ''' <summary>
    ''' Replaces each character that a file name may not hold (Windows' set and control characters) by an underscore.
    ''' </summary>
    Public Shared Function ReplaceIllegalFileNameChars(fileName As String) As String
        Dim result As New System.Text.StringBuilder(fileName.Length)
        For Each c As Char In fileName
            If "\/:*?""<>|".IndexOf(c) > -1 OrElse Char.IsControl(c) Then
                result.Append("_"c)
            Else
                result.Append(c)
            End If
        Next
        Return result.ToString()
    End Function

End Class
