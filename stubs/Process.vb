' Stands in for the Windows shell's file opener (ShellExecute), which Form2 reaches through
' Process.Start of a found file's path. Debian's Mono finds xdg-open on PATH for such a path but never
' runs it, and tries to run the file itself ("Access denied"). Being in the program's own namespace,
' this class is the Process that Form2 binds to; it hands the path to xdg-open on PATH.
Namespace search_listview
    Public NotInheritable Class Process
        Public Shared Function Start(fileName As String) As Diagnostics.Process
            Return Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("xdg-open", """" & fileName & """") With {.UseShellExecute = False})
        End Function
    End Class
End Namespace
