' Win32 declarations for kernel32 file handles and mailslots: CreateFile or CreateMailslot yields
' an IntPtr handle, ReadFile and WriteFile move bytes through it, the mailslot info calls query or
' change its read timeout, and CloseHandle releases it.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.IO
Namespace ЛИСЭНСЬ
Module API

    Public Declare Auto Function GetFileInformationByHandle Lib "kernel32.dll" (ByVal hFile As IntPtr, ByVal FileInfo As IntPtr) As Int32


    ''' <summary>
    ''' Declare Auto binds to CreateFileW on current Windows; the .NET file enums are passed as
    ''' their underlying integers.
    ''' </summary>
    Public Declare Auto Function CreateFile Lib "kernel32.dll" (ByVal lpFileName As String, ByVal dwDesiredAccess As System.IO.FileAccess, ByVal dwShareMode As System.IO.FileShare, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As System.IO.FileMode, ByVal dwFlagsAndAttributes As System.IO.FileAttributes, ByVal hTemplateFile As Int32) As IntPtr

    Public Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal handle As IntPtr) As Boolean

    ''' <summary>
    ''' ReturnImmediately is 0; WaitForever is -1, which the API reads as the all-ones wait-forever
    ''' value.
    ''' </summary>
    Enum READ_TIMEOUT As Integer
        ReturnImmediately
        WaitForever = -1
    End Enum

    ''' <summary>
    ''' Returns -1, the invalid handle value, on failure.
    ''' </summary>
    Public Declare Auto Function CreateMailslot Lib "kernel32.dll" (ByVal name As String, ByVal MaxMessageSize As Integer, ByVal ReadTimeOut As READ_TIMEOUT, ByVal SA As IntPtr) As IntPtr

    ''' <summary>
    ''' The ByRef arguments receive maximum message size, next message size, waiting message count
    ''' and read timeout.
    ''' </summary>
    Public Declare Auto Function GetMailslotInfo Lib "kernel32.dll" (ByVal Mailslot As IntPtr, ByRef MaxMessageSize As Integer, ByRef NextSize As Integer, ByRef MessageCount As Integer, ByRef ReadTimout As Integer) As Boolean

    Public Declare Auto Function SetMailslotInfo Lib "kernel32.dll" (ByVal Mailslot As IntPtr, ByVal ReadTimeout As Integer) As Boolean

    ''' <summary>
    ''' IntPtr fields keep the layout matching native OVERLAPPED in both 32- and 64-bit processes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Public Structure OVERLAPPED
        Dim [internal] As IntPtr
        Dim internalHigh As IntPtr
        Dim offset As Integer
        Dim OffsetHigh As Integer
        Dim hEvent As IntPtr
    End Structure

    <StructLayout(LayoutKind.Sequential)> Private Structure SECURITY_ATTRIBUTES
        Dim nLength As Integer
        Dim lpSecurityDescriptor As Integer
        Dim bInheritHandle As Integer
    End Structure

    ''' <summary>
    ''' lpOverlapped is ByRef, so a structure must always be passed; a default one is all zeros.
    ''' </summary>
    Public Declare Ansi Function ReadFile Lib "kernel32.dll" (ByVal hFile As IntPtr, ByVal lpBuffer As IntPtr, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByRef lpOverlapped As OVERLAPPED) As Integer

    Public Declare Ansi Function WriteFile Lib "kernel32.dll" (ByVal hFile As IntPtr, ByVal lpBuffer As IntPtr, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByRef lpOverlapped As OVERLAPPED) As Boolean

    ''' <summary>
    ''' These overloads marshal the buffer as an ANSI string, one byte per character.
    ''' </summary>
    Public Declare Ansi Function ReadFile Lib "kernel32.dll" (ByVal hFile As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByVal lpBuffer As System.Text.StringBuilder, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByRef lpOverlapped As OVERLAPPED) As Integer
    Public Declare Ansi Function WriteFile Lib "kernel32.dll" (ByVal hFile As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByVal lpBuffer As System.Text.StringBuilder, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByRef lpOverlapped As OVERLAPPED) As Boolean
End Module
End Namespace
