' Gets the Windows shell icon for a file path as a managed Bitmap: SHGetFileInfo supplies a native
' icon handle, which is copied into a bitmap and then released.
Option Explicit On

Imports System.Drawing
Imports System.Runtime.InteropServices

Public Class NativeMethods1
    Const MAX_PATH As Integer = 260
    Const NAMESIZE As Integer = 80
    Const SHGFI_ICON As Integer = &H100
    Private Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        ''' <summary>
        ''' The strings are marshalled as fixed-size inline character buffers so that the structure
        ''' matches the native layout.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)>
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=NAMESIZE)>
        Public szTypeName As String
    End Structure

    <DllImport("Shell32.dll", EntryPoint:="SHGetFileInfo")>
    Private Shared Function SHGetFileInfo( _
     ByVal pszPath As String, _
     ByVal dwFileAttributes As Integer, _
     ByRef psfi As SHFILEINFO, _
     ByVal cbFileInfo As Integer, _
     ByVal uFlags As Integer) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="DestroyIcon", SetLastError:=True)>
    Private Shared Function DestroyIcon( _
     ByVal hIcon As IntPtr) As Boolean
    End Function

    Public Shared Function GetShellIcon(ByVal path As String) As Bitmap
        Dim fi As New SHFILEINFO
        ' With SHGFI_ICON, a nonzero result means fi.hIcon holds an icon handle that this code
        ' owns and must destroy.
        Dim hImg As IntPtr = SHGetFileInfo(path, 0,
         fi, Marshal.SizeOf(Of SHFILEINFO)(fi), SHGFI_ICON)

        Dim bmp As Bitmap = Nothing
        If hImg <> IntPtr.Zero Then
            ' ToBitmap makes a new bitmap, so the handle can be destroyed afterwards.
            bmp = Icon.FromHandle(fi.hIcon).ToBitmap
            DestroyIcon(fi.hIcon)
        End If
        ' Returns Nothing when the lookup fails.
        Return bmp
    End Function
End Class
