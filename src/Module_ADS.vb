' Opens, probes and deletes NTFS alternate data streams by passing a "file:stream" path to the
' Win32 CreateFile and DeleteFile calls. ADSExits and GetADSHandle request the same read/write
' access and read/write sharing. ADSExits opens only an existing stream and closes it at once,
' while GetADSHandle opens or creates the stream and hands the handle to the caller.
Imports Microsoft.Win32.SafeHandles
Imports System.Runtime.InteropServices

Module Module_ADS

    Const GENERIC_ALL As Integer = &H10000000
    Const GENERIC_EXECUTE As Integer = &H20000000
    Const GENERIC_WRITE As Integer = &H40000000
    ''' <summary>
    ''' The high bit makes this Integer negative; it is only used as a bit flag combined with
    ''' GENERIC_WRITE.
    ''' </summary>
    Const GENERIC_READ As Integer = &H80000000
    Const FILE_SHARE_NONE = &H0
    Const FILE_SHARE_READ = &H1
    Const FILE_SHARE_WRITE = &H2
    Const FILE_SHARE_DELETE = &H4
    Const CREATE_NEW = 1
    Const CREATE_ALWAYS = 2
    Const OPEN_EXISTING = 3
    Const OPEN_ALWAYS = 4
    Const FILE_ATTRIBUTE_NORMAL = &H80
    Const FILE_FLAG_NO_BUFFERING = &H20000000

    Private Declare Auto Function CreateFile Lib "kernel32.dll" (ByVal lpFileName As String, _
            ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, _
            ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, _
            ByVal dwCreationDistribution As Integer, ByVal dwFlagsAndAttributes As Integer, _
            ByVal hTemplateFile As IntPtr) As SafeFileHandle

    Private Declare Auto Function DeleteFile Lib "kernel32.dll" _
       (ByVal lpFileName As String) As Integer

    Private Structure SECURITY_ATTRIBUTES
        Public nLength As Integer
        Public lpSecurityDescriptor As IntPtr
        Public bInheritHandle As Boolean
    End Structure

    Public Function DeleteADS(ByVal FileName As String, ByVal ADSName As String) As Long
        ' Win32 DeleteFile returns nonzero on success and zero on failure, for example when the
        ' file or stream does not exist.
        Return (DeleteFile(FileName + ":" + ADSName))
    End Function

    Public Function ADSExits(ByVal FileName As String, ByVal ADSName As String) As Boolean
        Dim handle As SafeFileHandle
        Dim mSA As SECURITY_ATTRIBUTES

        mSA = New SECURITY_ATTRIBUTES
        mSA.nLength = 0
        mSA.lpSecurityDescriptor = 0
        mSA.bInheritHandle = False

        ' Any failure to open returns False, not only a missing stream; because write access is
        ' requested, a stream that can be read but not written also reports False.
        handle = CreateFile(FileName + ":" + ADSName, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, mSA, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, 0)

        If handle.IsInvalid Then
            Return False
        Else
            handle.Close()
            Return True
        End If
    End Function

    Public Function GetADSHandle(ByVal FileName As String, ByVal ADSName As String) As SafeFileHandle
        Dim fh As SafeFileHandle
        Dim mSA As SECURITY_ATTRIBUTES

        mSA = New SECURITY_ATTRIBUTES

        mSA.nLength = 0
        mSA.lpSecurityDescriptor = 0
        mSA.bInheritHandle = False

        ' OPEN_ALWAYS creates the stream when it does not exist, so this call also makes new
        ' streams. The caller must check IsInvalid and close the returned handle.
        fh = CreateFile(FileName + ":" + ADSName, GENERIC_READ Or GENERIC_WRITE, FILE_SHARE_READ Or FILE_SHARE_WRITE, mSA, OPEN_ALWAYS, FILE_ATTRIBUTE_NORMAL, 0)

        Return fh
    End Function

End Module
