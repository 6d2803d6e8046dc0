Imports System.Runtime.InteropServices
Imports Microsoft.Win32.SafeHandles

''' <summary>
''' Declarations for opening a file or device with CreateFile and querying it with DeviceIoControl.
''' Enum members are native flag bits and are combined with Or.
''' </summary>
Friend Module Win32

    ''' <summary>For Win32 API Calls.</summary>
    ''' <remarks>http://www.pinvoke.net/default.aspx/Constants/EFileAccess.html</remarks>
    Public Enum EFileAccess As Integer

        ''' <summary>The right to delete the object.</summary>
        DELETE = 65536

        ''' <summary>The right to read the information in the object's security descriptor. This does not include the information in an SACL.</summary>
        READ_CONTROL = 131072

        ''' <summary>The right to use the object for synchronization. This enables a thread to wait until the object is in the signaled state.</summary>
        SYNCHRONIZE = 1048576

        ''' <summary>The right to modify the discretionary access control list (DACL) of the object.</summary>
        WRITE_DAC = 262144

        ''' <summary>The right to change the owner in the object's security descriptor.</summary>
        WRITE_OWNER = 524288

        ''' <summary>
        ''' Sum of DELETE, READ_CONTROL, WRITE_DAC and WRITE_OWNER: 65536 + 131072 + 262144 + 524288
        ''' = 983040.
        ''' </summary>
        STANDARD_RIGHTS_REQUIRED = 983040

        ''' <summary>Read access. Equivalent to READ_CONTROL</summary>
        STANDARD_RIGHTS_READ = READ_CONTROL

        ''' <summary>Write access. Equivalent to READ_CONTROL</summary>
        STANDARD_RIGHTS_WRITE = READ_CONTROL

        ''' <summary>Execute access. Equivalent to READ_CONTROL</summary>
        STANDARD_RIGHTS_EXECUTE = READ_CONTROL

        ''' <summary>Required to a access SACL.</summary>
        ACCESS_SYSTEM_SECURITY = 16777216

        ''' <summary>
        ''' Requests every right the caller can be granted instead of a fixed set.
        ''' </summary>
        MAXIMUM_ALLOWED = 33554432

        ''' <summary>
        ''' STANDARD_RIGHTS_REQUIRED plus SYNCHRONIZE: 983040 + 1048576 = 2031616.
        ''' </summary>
        STANDARD_RIGHTS_ALL = 2031616

        ''' <summary>
        ''' &amp;HFFFF, the low 16 bits, which hold the object-specific rights.
        ''' </summary>
        SPECIFIC_RIGHTS_ALL = 65535

        ''' <summary>Generic read access (GENERIC_READ)</summary>
        GENERIC_READ = &H80000000

        ''' <summary>Generic write access (GENERIC_WRITE)</summary>
        GENERIC_WRITE = 1073741824

        ''' <summary>Generic execute access (GENERIC_EXECUTE)</summary>
        GENERIC_EXECUTE = 536870912

        ''' <summary>
        ''' Generic rights use the top four bits. GENERIC_READ, &amp;H80000000, is the sign bit, so
        ''' it is a negative Integer.
        ''' </summary>
        GENERIC_ALL = 268435456
    End Enum


    ''' <summary>For Win32 API Calls.</summary>
    ''' <remarks>http://www.pinvoke.net/default.aspx/Constants/EFileAttributes.html</remarks>
    Public Enum EFileAttributes As Integer

        ''' <summary>Readonly</summary>
        FILE_ATTRIBUTE_READONLY = 1

        ''' <summary>Hidden</summary>
        FILE_ATTRIBUTE_HIDDEN = 2

        ''' <summary>System</summary>
        FILE_ATTRIBUTE_SYSTEM = 4

        ''' <summary>Directory</summary>
        FILE_ATTRIBUTE_DIRECTORY = 16

        ''' <summary>Archive</summary>
        FILE_ATTRIBUTE_ARCHIVE = 32

        ''' <summary>Device</summary>
        FILE_ATTRIBUTE_DEVICE = 64

        ''' <summary>Normal</summary>
        FILE_ATTRIBUTE_NORMAL = 128

        ''' <summary>Temporary</summary>
        FILE_ATTRIBUTE_TEMPORARY = 256

        ''' <summary>SparseFile</summary>
        FILE_ATTRIBUTE_SPARSE_FILE = 512

        ''' <summary>ReparsePoint</summary>
        FILE_ATTRIBUTE_REPARSE_POINT = 1024

        ''' <summary>Compressed</summary>
        FILE_ATTRIBUTE_COMPRESSED = 2048

        ''' <summary>Offline</summary>
        FILE_ATTRIBUTE_OFFLINE = 4096

        ''' <summary>NotContentIndexed</summary>
        FILE_ATTRIBUTE_NOT_CONTENT_INDEXED = 8192

        ''' <summary>Encrypted</summary>
        FILE_ATTRIBUTE_ENCRYPTED = 16384

        ''' <summary>Virtual</summary>
        FILE_ATTRIBUTE_VIRTUAL = 65536

        ''' <summary>Write Through</summary>
        FILE_FLAG_WRITE_THROUGH = &H80000000

        ''' <summary>Overlapped</summary>
        FILE_FLAG_OVERLAPPED = 1073741824

        ''' <summary>No Buffering</summary>
        FILE_FLAG_NO_BUFFERING = 536870912

        ''' <summary>Random Access</summary>
        FILE_FLAG_RANDOM_ACCESS = 268435456

        ''' <summary>Sequential Scan</summary>
        FILE_FLAG_SEQUENTIAL_SCAN = 134217728

        ''' <summary>Delete On Close</summary>
        FILE_FLAG_DELETE_ON_CLOSE = 67108864

        ''' <summary>Back up Semantics</summary>
        FILE_FLAG_BACKUP_SEMANTICS = 33554432

        ''' <summary>Posix Semantics</summary>
        FILE_FLAG_POSIX_SEMANTICS = 16777216

        ''' <summary>Open Reparse Point</summary>
        FILE_FLAG_OPEN_REPARSE_POINT = 2097152

        ''' <summary>Open No Recall</summary>
        FILE_FLAG_OPEN_NO_RECALL = 1048576
    End Enum

    ''' <summary>For Win32 API Calls.</summary>
    ''' <remarks>http://www.pinvoke.net/default.aspx/Constants/ECreationDisposition.html</remarks>
    Public Enum ECreationDisposition As Integer

        ''' <summary>CreateNew</summary>
        CREATE_NEW = 1
        ''' <summary>
        ''' Creation dispositions are single values, not bits. Exactly one is passed per call, and
        ''' they must not be combined.
        ''' </summary>
        CREATE_ALWAYS = 2
        ''' <summary>
        ''' Fails when the object does not exist. This is the disposition used for opening devices.
        ''' </summary>
        OPEN_EXISTING = 3
        OPEN_ALWAYS = 4
        ''' <summary>
        ''' Requires the handle to be opened with GENERIC_WRITE.
        ''' </summary>
        TRUNCATE_EXISTING = 5
    End Enum


    ''' <summary>For Win32 API Calls.</summary>
    ''' <remarks>http://www.pinvoke.net/default.aspx/Constants/EFileShare.html</remarks>
    Public Enum EFileShare As Integer

        ''' <summary>
        ''' Zero shares nothing, so other opens of the object fail while this handle stays open.
        ''' </summary>
        FILE_SHARE_NONE = &H0

        ''' <summary>
        ''' Enables subsequent open operations on an object to request read access. 
        ''' Otherwise, other processes cannot open the object if they request read access. 
        ''' If this flag is not specified, but the object has been opened for read access, the function fails.
        ''' </summary>
        FILE_SHARE_READ = &H1

        ''' <summary>
        ''' Enables subsequent open operations on an object to request write access. 
        ''' Otherwise, other processes cannot open the object if they request write access. 
        ''' If this flag is not specified, but the object has been opened for write access, the function fails.
        ''' </summary>
        FILE_SHARE_WRITE = &H2

        ''' <summary>
        ''' Enables subsequent open operations on an object to request delete access. 
        ''' Otherwise, other processes cannot open the object if they request delete access.
        ''' If this flag is not specified, but the object has been opened for delete access, the function fails.
        ''' </summary>
        FILE_SHARE_DELETE = &H4
    End Enum


    ''' <summary>For DeviceIo API Calls.</summary>
    Public Structure STORAGE_DEVICE_NUMBER

        ''' <summary>
        ''' Three 32-bit fields in native order make a 12-byte structure. Its Marshal.SizeOf is the
        ''' output buffer size to pass to DeviceIoControl. Reordering or widening a field breaks the
        ''' layout.
        ''' </summary>
        Public DeviceType As Integer

        Public DeviceNumber As Integer

        ''' <summary>
        ''' Set to -1 when the device cannot be partitioned.
        ''' </summary>
        Public PartitionNumber As Integer
    End Structure


    ''' <summary>For Win32 API Calls.</summary>
    ''' <remarks>http://msdn.microsoft.com/ja-jp/library/aa363858.aspx</remarks>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Function CreateFile( _
        ByVal lpFileName As String, _
        ByVal dwDesiredAccess As EFileAccess, _
        ByVal dwShareMode As EFileShare, _
        ByVal lpSecurityAttributes As IntPtr, _
        ByVal dwCreationDisposition As ECreationDisposition, _
        ByVal dwFlagsAndAttributes As EFileAttributes, _
        ByVal hTemplateFile As IntPtr) As SafeFileHandle
    End Function

    ''' <summary>For Win32 API Calls.</summary>
    ''' <remarks>http://pinvoke.net/</remarks>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, ExactSpelling:=True, SetLastError:=True)> _
    Public Function DeviceIoControl( _
        ByVal hDevice As Microsoft.Win32.SafeHandles.SafeFileHandle, _
        ByVal dwIoControlCode As Int32, _
        ByVal lpInBuffer As IntPtr, _
        ByVal nInBufferSize As Int32, _
        ByVal lpOutBuffer As IntPtr, _
        ByVal nOutBufferSize As Int32, _
        ByRef lpBytesReturned As Int32, _
        ByVal lpOverlapped As IntPtr) As Boolean

    End Function

End Module
