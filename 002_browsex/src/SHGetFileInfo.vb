' Declares the shell32 and user32 entry points used to fetch a file's shell icon, and wraps them
' in SHGetFileInfoWEx, which returns a managed Icon. The wrapper calls the Unicode variant, clones
' an Icon from the returned native handle, and then destroys that handle.
Imports System.Runtime.InteropServices

Public Module SHGetFileInfo

    ''' <summary>
    ''' SHGFI_LARGEICON is zero, so SHGFI_ICON alone gives the large icon; SHGFI_ICON Or
    ''' SHGFI_SMALLICON (&amp;H101) gives the small one.
    ''' </summary>
    Public Const SHGFI_ICON = &H100
    Public Const SHGFI_LARGEICON = &H0
    Public Const SHGFI_SMALLICON = &H1

    Public Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure

    ''' <summary>
    ''' The Unicode CharSet makes the fixed strings 260 and 80 UTF-16 characters wide, which
    ''' Marshal.SizeOf then reports as cbFileInfo.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Public Structure SHFILEINFOW
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure

    Declare Function SHGetFileInfo Lib "shell32.dll" ( _
        ByVal pszPath As String, _
        ByVal dwFileAttributes As Integer, _
        ByRef psfi As SHFILEINFO, _
        ByVal cbFileInfo As Integer, _
        ByVal uFlags As Integer) As IntPtr

    Declare Unicode Function SHGetFileInfoW Lib "shell32.dll" ( _
        ByVal pszPath As String, _
        ByVal dwFileAttributes As Integer, _
        ByRef psfi As SHFILEINFOW, _
        ByVal cbFileInfo As Integer, _
        ByVal uFlags As Integer) As IntPtr

    Public Function SHGetFileInfoWEx(ByVal pszPath As String, ByVal uFlags As Integer) As Icon
        Dim sfi As New SHFILEINFOW

        ' The return value is not checked; if no icon is filled in, hIcon stays zero.
        SHGetFileInfoW(pszPath, 0, sfi, _
            Marshal.SizeOf(sfi), _
            uFlags)

        ' Any exception from FromHandle or Clone makes the function return Nothing.
        Try
            Return Icon.FromHandle(sfi.hIcon).Clone()
        Catch
            Return Nothing
        Finally
            ' Finally runs after the clone is taken, so the shell's handle is released on every
            ' path.
            DestroyIcon(sfi.hIcon)
        End Try
    End Function

    Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

End Module
