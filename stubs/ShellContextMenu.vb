' Stands in for the Windows shell's context menu, which is COM and not on this machine: a menu with
' one item, Open, which opens the files as a double-click on them does.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Namespace ShellTestApp
    Public Class ShellContextMenu
        Public Sub ShowContextMenu(files As FileInfo(), pointScreen As Point)
            Dim menu As New ContextMenuStrip()
            menu.Items.Add("Open", Nothing, Sub() Array.ForEach(files, Sub(file) Global.search_listview.Process.Start(file.FullName)))
            menu.Show(pointScreen)
        End Sub
    End Class
End Namespace
