Option Explicit
Option Strict

Imports System.Runtime.InteropServices

Namespace ЛИСЭНСЬ
    ''' <summary>
    ''' Friend keeps these native declarations visible only inside this assembly.
    ''' </summary>
    Friend Module API

        Private Structure SECURITY_ATTRIBUTES
            Dim nLength As Int32
            Dim lpSecurityDescriptor As Int32
            Dim bInheritHandle As Int32
        End Structure

        ''' <summary>
        ''' ReadFile and WriteFile below take this ByRef, so they always pass the kernel a pointer
        ''' to one of these structures, never a null pointer.
        ''' </summary>
        Structure OVERLAPPED
            Dim internal As IntPtr
            Dim internalHigh As IntPtr
            Dim offset As Int32
            Dim OffsetHigh As Int32
            Dim hEvent As IntPtr
        End Structure

        ''' <summary>
        ''' CreateMailslot takes its timeout as this enum, so a timeout in milliseconds must be
        ''' converted to READ_TIMEOUT. Any Int32 value passes through unchanged, and -1 is the
        ''' wait-forever value.
        ''' </summary>
        Enum READ_TIMEOUT
            ReturnImmediately = 0
            WaitForever = -1
        End Enum

#Region " Win32 API Declarations "
        'Used to set and obtain file pointer information etc.
        Declare Auto Function SetMailslotInfo Lib "kernel32.dll" _
          (ByVal Mailslot As IntPtr, _
          ByVal ReadTimeout As Int32) As Boolean

        'Obtains information about mailslots
        Declare Auto Function GetMailslotInfo Lib "kernel32.dll" _
          (ByVal Mailslot As IntPtr, _
          ByRef MaxMessageSize As Int32, _
          ByRef NextSize As Int32, _
          ByRef MessageCount As Int32, _
          ByRef ReadTimout As Int32) As Boolean

        'The CreateMailslot function creates a mailslot with 
        'the specified name and returns a handle to the mailslot. 
        'A mailbox uses a mailslot to receive messages; a process 
        'that reads messages from the mailslot is the mailslot 
        'server. Any process can write messages to the mailslot. 
        'The first use of the mailslot creates the mailbox and the 
        'system allocates the specified amount of memory to store messages.
        '
        ' PARAMETERS
        ' ----------
        '
        '   name
        '       Pointer to a null-terminated string that specifies 
        '       the mailslot name. The string must have the following 
        '       form: 
        '       
        '           \\.\mailslot\[path\]name 
        '           
        '       The mailslot name must not include a backslash in the 
        '       name portion of the mailslot name string. The name 
        '       portion, including the null terminator, must not have 
        '       more than MAX_PATH characters. 
        '   
        '   nMaxMessageSize
        '       The maximum size, in bytes, of a message that can be 
        '       written to the mailslot, or zero for a message of any size.
        ' 
        '   lReadTimeout
        '       The amount of time, in milliseconds, that a read 
        '       operation can wait for a message to arrive, or one of the 
        '       following values:
        ' 
        '           MAILSLOT_WAIT_FOREVER 
        '               A read operation will not time out. 
        '           MAILSLOT_NO_MESSAGE 
        '               A read operation will time out immediately if there 
        '               is no message in the mailslot. 
        ' 
        '   pSecurityAttributes
        '       Pointer to a SECURITY_ATTRIBUTES structure. The 
        '       bInheritHandle member specifies whether processes created 
        '       by the current process inherit a handle to the mailslot. 
        '       
        ' RETURNS
        ' -------
        '
        '   If the function succeeds, the return value is a handle to 
        '   the server end of the mailslot. 
        '
        '   If the function fails, the return value is 
        '   INVALID_HANDLE_VALUE. 
        '
        ' NOTE: 
        '   Handles returned by CreateMailslot should be treated as empty
        '   files. You can use SetMailslotInfo and GetMailslotInfo to set
        '   and obtain file pointer information.
        ' 
        Declare Auto Function CreateMailslot Lib "kernel32.dll" _
          (ByVal name As String, _
          ByVal MaxMessageSize As Int32, _
          ByVal ReadTimeOut As READ_TIMEOUT, _
          ByVal SA As IntPtr) As IntPtr

        ''' <summary>
        ''' The caller allocates and frees the unmanaged buffer, sized for
        ''' BY_HANDLE_FILE_INFORMATION. A zero return means failure.
        ''' </summary>
        Declare Auto Function GetFileInformationByHandle Lib "kernel32.dll" _
          (ByVal hFile As IntPtr, _
          ByVal FileInfo As IntPtr) As Int32

        ''' <summary>
        ''' Both WriteFile overloads bind the same entry point. This one writes from raw unmanaged
        ''' memory that the caller owns.
        ''' </summary>
        Declare Function WriteFile Lib "kernel32.dll" Alias "WriteFile" _
          (ByVal hFile As IntPtr, _
          ByVal lpBuffer As IntPtr, _
          ByVal nNumberOfBytesToWrite As Int32, _
          ByRef lpNumberOfBytesWritten As Int32, _
          ByRef lpOverlapped As OVERLAPPED) As Boolean

        ''' <summary>
        ''' LPStr marshals the text as ANSI, so the byte count is the ANSI length. For example,
        ''' "abc" in a single-byte code page is 3.
        ''' </summary>
        Declare Function WriteFile Lib "kernel32.dll" Alias "WriteFile" _
          (ByVal hFile As IntPtr, _
          <MarshalAs(UnmanagedType.LPStr)> ByVal lpBuffer As System.Text.StringBuilder, _
          ByVal nNumberOfBytesToWrite As Int32, _
          ByRef lpNumberOfBytesWritten As Int32, _
          ByRef lpOverlapped As OVERLAPPED) As Boolean

        ''' <summary>
        ''' Reads into caller-owned unmanaged memory. A nonzero return means success, and
        ''' lpNumberOfBytesRead gives the bytes actually filled.
        ''' </summary>
        Declare Function ReadFile Lib "kernel32.dll" Alias "ReadFile" _
          (ByVal hFile As IntPtr, _
          ByVal lpBuffer As IntPtr, _
          ByVal nNumberOfBytesToRead As Int32, _
          ByRef lpNumberOfBytesRead As Int32, _
          ByRef lpOverlapped As OVERLAPPED) As Int32

        ''' <summary>
        ''' The marshaller sizes the native buffer from the StringBuilder's capacity, so the
        ''' capacity must be at least nNumberOfBytesToRead.
        ''' </summary>
        Declare Function ReadFile Lib "kernel32.dll" Alias "ReadFile" _
          (ByVal hFile As IntPtr, _
          <MarshalAs(UnmanagedType.LPStr)> ByVal lpBuffer As System.Text.StringBuilder, _
          ByVal nNumberOfBytesToRead As Int32, _
          ByRef lpNumberOfBytesRead As Int32, _
          ByRef lpOverlapped As OVERLAPPED) As Int32

        ''' <summary>
        ''' Each handle from CreateMailslot or CreateFile must be closed exactly once.
        ''' </summary>
        Declare Auto Function CloseHandle Lib "kernel32.dll" _
          (ByVal handle As IntPtr) As Boolean

        ''' <summary>
        ''' The System.IO enums pass through as their raw numbers. For example, FileMode.Open (3)
        ''' arrives as OPEN_EXISTING. Failure returns INVALID_HANDLE_VALUE, which is -1 and not
        ''' zero.
        ''' </summary>
        Declare Auto Function CreateFile Lib "kernel32.dll" _
          (ByVal lpFileName As String, _
          ByVal dwDesiredAccess As System.IO.FileAccess, _
          ByVal dwShareMode As System.IO.FileShare, _
          ByVal lpSecurityAttributes As IntPtr, _
          ByVal dwCreationDisposition As System.IO.FileMode, _
          ByVal dwFlagsAndAttributes As System.IO.FileAttributes, _
          ByVal hTemplateFile As Int32) As IntPtr
#End Region

    End Module
End Namespace
