' Declares the Windows shell, user32 and kernel32 entry points the program calls directly, with
' the structures and flag enums they need. SHGetFileInfoWEx is the one helper with a body: it asks
' the shell for a file's icon, copies it into a managed Icon, then frees the native handle. The
' Win32 module supplies CreateFile, whose SafeFileHandle is the device handle that DeviceIoControl
' takes. STORAGE_DEVICE_NUMBER is a three-integer layout that fits DeviceIoControl's raw output
' buffer.
Imports System.Runtime.InteropServices
Imports System

#Region "Windows API"
Public Module SHGetFileInfo

    ''' <summary>
    ''' These are combined with Or as uFlags: SHGFI_ICON Or SHGFI_SMALLICON gives &amp;H101 for the
    ''' small icon, while SHGFI_LARGEICON is zero, so SHGFI_ICON alone (&amp;H100) yields the large
    ''' icon.
    ''' </summary>
    Public Const SHGFI_ICON = &H100
    Public Const SHGFI_LARGEICON = &H0
    Public Const SHGFI_SMALLICON = &H1

    Public Declare Unicode Function SHGetFileInfoW Lib "shell32.dll" (ByVal pszPath As String, _
        ByVal dwFileAttributes As Integer, _
        ByRef psfi As SHFILEINFOW, _
        ByVal cbFileInfo As Integer, _
        ByVal uFlags As Integer) As IntPtr

    Public Declare Ansi Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr

    ''' <summary>
    ''' SHGetFileInfoW's return value is not checked, so success is judged only by whether building
    ''' the managed Icon throws; on any exception the caller gets Nothing.
    ''' </summary>
    Public Function SHGetFileInfoWEx(ByVal pszPath As String, ByVal uFlags As Integer) As System.Drawing.Icon
        Dim shinfo As New SHFILEINFOW

        ' Marshal.SizeOf sizes the Unicode structure, whose 260- and 80-character strings take two
        ' bytes per character, so cbFileInfo matches the buffer the W function writes.
        SHGetFileInfoW(pszPath, 0, shinfo, Marshal.SizeOf(shinfo), uFlags)

        Try
            ' Clone must happen inside the Try, before the Finally destroys the shell's handle, so
            ' the returned Icon is not just a wrapper around the handle being destroyed.
            Return System.Drawing.Icon.FromHandle(shinfo.hIcon).Clone()
        Catch
            Return Nothing
        Finally
            ' Runs on both the success and the failure path, so the shell-allocated icon handle is
            ' released on both.
            DestroyIcon(shinfo.hIcon)
        End Try
    End Function

    Public Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' Without a CharSet the ByValTStr strings marshal as single-byte characters, giving a smaller
    ''' layout than SHFILEINFOW; each structure must only be passed to its matching Ansi or Unicode
    ''' function.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
Structure SHFILEINFO
        Public hIcon As IntPtr          '  : icon
        Public iIcon As Integer         '  : icoIndex
        Public dwAttributes As Integer  '  : SFGAO_ flags
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String

    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
Structure SHFILEINFOW
        Public hIcon As IntPtr          '  : icon
        Public iIcon As Integer         '  : icoIndex
        Public dwAttributes As Integer  '  : SFGAO_ flags
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String

    End Structure
End Module

Module Win32
    Public Enum EFileAccess
        DELETE = &H10000
        READ_CONTROL = &H20000
        WRITE_DAC = &H40000
        WRITE_OWNER = &H80000
        SYNCHRONIZE = &H100000

        STANDARD_RIGHTS_REQUIRED = &HF0000
        STANDARD_RIGHTS_READ = READ_CONTROL
        STANDARD_RIGHTS_WRITE = READ_CONTROL
        STANDARD_RIGHTS_EXECUTE = READ_CONTROL
        STANDARD_RIGHTS_ALL = &H1F0000
        SPECIFIC_RIGHTS_ALL = &HFFFF

        ACCESS_SYSTEM_SECURITY = &H1000000
        MAXIMUM_ALLOWED = &H2000000

        ''' <summary>
        ''' As VB hex Integer literals these high-bit values are negative (&amp;H80000000 is
        ''' -2147483648), yet they still combine correctly with Or.
        ''' </summary>
        GENERIC_READ = &H80000000
        GENERIC_WRITE = &H40000000
        GENERIC_EXECUTE = &H20000000
        GENERIC_ALL = &H10000000
    End Enum

    Public Enum EFileAttributes
        FILE_ATTRIBUTE_READONLY = &H1
        FILE_ATTRIBUTE_HIDDEN = &H2
        FILE_ATTRIBUTE_SYSTEM = &H4
        FILE_ATTRIBUTE_DIRECTORY = &H10
        FILE_ATTRIBUTE_ARCHIVE = &H20
        FILE_ATTRIBUTE_DEVICE = &H40
        FILE_ATTRIBUTE_NORMAL = &H80
        FILE_ATTRIBUTE_TEMPORARY = &H100
        FILE_ATTRIBUTE_SPARSE_FILE = &H200
        FILE_ATTRIBUTE_REPARSE_POINT = &H400
        FILE_ATTRIBUTE_COMPRESSED = &H800
        FILE_ATTRIBUTE_OFFLINE = &H1000

        FILE_ATTRIBUTE_NOT_CONTENT_INDEXED = &H2000
        FILE_ATTRIBUTE_ENCRYPTED = &H4000
        FILE_ATTRIBUTE_VIRTUAL = &H10000

        ''' <summary>
        ''' Attributes use the low bits and FILE_FLAG_ values the high bits, so both can be Or-ed
        ''' into CreateFile's single dwFlagsAndAttributes argument.
        ''' </summary>
        FILE_FLAG_WRITE_THROUGH = &H80000000
        FILE_FLAG_OVERLAPPED = &H40000000
        FILE_FLAG_NO_BUFFERING = &H20000000
        FILE_FLAG_RANDOM_ACCESS = &H10000000
        FILE_FLAG_SEQUENTIAL_SCAN = &H8000000
        FILE_FLAG_DELETE_ON_CLOSE = &H4000000
        FILE_FLAG_BACKUP_SEMANTICS = &H2000000
        FILE_FLAG_POSIX_SEMANTICS = &H1000000
        FILE_FLAG_OPEN_REPARSE_POINT = &H200000
        FILE_FLAG_OPEN_NO_RECALL = &H100000

    End Enum

    ''' <summary>
    ''' These are exclusive choices, not bit flags, and must not be combined.
    ''' </summary>
    Public Enum ECreationDisposition
        CREATE_NEW = 1
        CREATE_ALWAYS = 2
        OPEN_EXISTING = 3
        OPEN_ALWAYS = 4
        TRUNCATE_EXISTING = 5
    End Enum

    Public Enum EFileShare
        FILE_SHARE_NONE = &H0
        FILE_SHARE_READ = &H1
        FILE_SHARE_WRITE = &H2
        FILE_SHARE_DELETE = &H4
    End Enum
    ''' <summary>
    ''' Three Integers laid out in order make a 12-byte block, so a DeviceIoControl output buffer
    ''' must be at least that size before it is read back with Marshal.PtrToStructure.
    ''' </summary>
    Public Structure STORAGE_DEVICE_NUMBER
        Public DeviceType As Integer
        Public DeviceNumber As Integer
        Public PartitionNumber As Integer
    End Structure

    ''' <summary>
    ''' The caller allocates and frees the IntPtr buffers; SetLastError lets
    ''' Marshal.GetLastWin32Error explain a False result.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="DeviceIoControl", ExactSpelling:=True, CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Function DeviceIoControl(ByVal hDevice As Microsoft.Win32.SafeHandles.SafeFileHandle, ByVal dwIoControlCode As Integer, ByVal lpInBuffer As IntPtr, ByVal nInBufferSize As Integer, ByVal lpOutBuffer As IntPtr, ByVal nOutBufferSize As Integer, ByRef lpBytesReturned As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    End Function

    <DllImport("kernel32.dll", EntryPoint:="CreateFile", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As EFileAccess, ByVal dwShareMode As EFileShare, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As ECreationDisposition, ByVal dwFlagsAndAttributes As EFileAttributes, ByVal hTemplateFile As IntPtr) As Microsoft.Win32.SafeHandles.SafeFileHandle
    End Function
End Module
#End Region
