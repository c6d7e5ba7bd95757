Imports System.IO

''' <summary>
''' A fresh database, made by the same step as the site's (stubs/makedb.sh), and an environment on it.
''' </summary>
Public Module TestDatabase
    ''' <summary>
    ''' The Guid in the name keeps separate test instances on separate files; both paths go to the
    ''' script in double quotes, so a path with spaces stays one argument.
    ''' </summary>
    Public Function Create() As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "bribeno-test-" & Guid.NewGuid().ToString("N") & ".db")
        Dim script As String = IO.Path.Combine(RepositoryRoot(), "stubs", "makedb.sh")
        ' UseShellExecute False starts bash directly; the wait means the file is complete before
        ' an environment opens it, and a nonzero exit throws.
        Using p As Process = Process.Start(New ProcessStartInfo("bash", $"""{script}"" ""{path}""") With {.UseShellExecute = False})
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("makedb.sh failed")
        End Using
        Return path
    End Function

    Public Function NewEnvironment(Optional userName As String = "admin") As Exact.Core.Environment
        Return New Exact.Core.Environment(Create(), userName)
    End Function

    ''' <summary>
    ''' Walks up from the test assembly's directory until one holds BribeNo.slnx, so the solution
    ''' file must be in an ancestor directory.
    ''' </summary>
    Private Function RepositoryRoot() As String
        Dim dir As String = IO.Path.GetDirectoryName(GetType(TestDatabase).Assembly.Location)
        Do Until File.Exists(IO.Path.Combine(dir, "BribeNo.slnx"))
            ' TrimEnd drops a trailing separator, so GetDirectoryName goes up one level.
            dir = IO.Path.GetDirectoryName(dir.TrimEnd(IO.Path.DirectorySeparatorChar))
        Loop
        Return dir
    End Function
End Module
