' Declares the interop surface for COM structured storage: ole32, shlwapi and kernel32 entry
' points that create or open compound files and streams over files, HGLOBAL memory or ILockBytes,
' plus the structures, enums and IStream, ILockBytes and IEnumSTATSTG definitions they exchange.
' The native functions return Integer HRESULTs that callers compare with S_OK or
' STG_E_FILEALREADYEXISTS, while interface methods other than IEnumSTATSTG.Next raise failures as
' exceptions. For an in-memory compound file, CreateILockBytesOnHGlobal feeds
' StgCreateDocfileOnILockBytes, and GetHGlobalFromILockBytes, GlobalSize and CopyMemory then copy
' the bytes out.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System.Runtime.InteropServices.Marshal
Namespace Ellerix.CommonClasses.StructuredStorage
''' <summary>
''' ulKind decides whether Name_Or_ID holds a pointer to a wide-character name (PRSPEC_LPWSTR) or a
''' numeric property ID (PRSPEC_PROPID).
''' </summary>
<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
Public Structure PROPSPEC
    Public ulKind As PRPSPEC
    Public Name_Or_ID As IntPtr
End Structure
''' <summary>
''' Offsets are fixed by hand to the native layout: version at 0, reserved at 2, sector size at 4,
''' and the template name at 8 as a pointer to a Unicode string.
''' </summary>
<StructLayout(LayoutKind.Explicit, Size:=12, CharSet:=CharSet.Unicode)> _
Public Structure STGOPTIONS
    <FieldOffset(0)> _
    Public usVersion As Short
    <FieldOffset(2)> _
    Public reserved As Short
    <FieldOffset(4)> _
    Public ulSectorSize As Int32

    <FieldOffset(8), MarshalAs(UnmanagedType.LPWStr)> _
    Public pwcsTemplateFile As String
End Structure
End Namespace
Namespace Ellerix.CommonClasses.StructuredStorage
Public Enum PRPSPEC
    PRSPEC_LPWSTR = 0
    PRSPEC_PROPID = 1
    PRSPEC_INVALID = -1
End Enum
''' <summary>
''' Passed unchanged as stgfmt to StgCreateStorageEx and StgOpenStorageEx, so each value must equal
''' the native format constant.
''' </summary>
Public Enum STGFMT
    STGFMT_STORAGE = 0
    STGFMT_FILE = 3
    STGFMT_ANY = 4
    STGFMT_DOCFILE = 5
End Enum

''' <summary>
''' Bits combine with Or and Default is the empty set, so Overwrite Or Consolidate gives 9.
''' </summary>
<Flags()> _
Public Enum CommitFlags
    [Default] = 0
    Overwrite = 1
    OnlyIfCurrent = 2
    DangeroslyCommitMerelyToDiskCache = 4
    Consolidate = 8
End Enum

Public Enum MoveFlags
    STGMOVE_MOVE = 0
    STGMOVE_COPY = 1
    STGMOVE_SHALLOWCOPY = 2
End Enum
Public Module API
    ''' <summary>
    ''' The hex literal is a negative Integer, so it compares directly with the Integer results
    ''' these functions return.
    ''' </summary>
    Public Const STG_E_FILEALREADYEXISTS As Integer = &H80030050
    Public Const S_OK As Integer = 0
    ''' <summary>
    ''' pStgOptions is an Integer here, so passing 0 sends a null pointer; the overload below passes
    ''' a STGOPTIONS by reference instead.
    ''' </summary>
    Declare Unicode Function StgCreateStorageEx Lib "ole32" _
(ByVal pwcsName As String, _
 ByVal grfMode As Integer, _
 ByVal stgfmt As STGFMT, _
 ByVal grfAttrs As Integer, _
 ByVal pStgOptions As Integer, _
  ByVal reserved2 As Integer, _
   ByRef riid As Guid, _
 <MarshalAs(UnmanagedType.Interface)> ByRef ppObjectOpen As IStorage) As Integer

    Declare Unicode Function StgCreateStorageEx Lib "ole32" _
(ByVal pwcsName As String, _
 ByVal grfMode As Integer, _
 ByVal stgfmt As STGFMT, _
 ByVal grfAttrs As Integer, _
 ByRef pStgOptions As STGOPTIONS, _
  ByVal reserved2 As Integer, _
   ByRef riid As Guid, _
 <MarshalAs(UnmanagedType.Interface)> ByRef ppObjectOpen As IStorage) As Integer


    ''' <summary>
    ''' ppObjectOpen is an Object because the interface returned depends on riid; cast it to the
    ''' interface that was requested.
    ''' </summary>
    Declare Unicode Function StgOpenStorageEx Lib "ole32" _
 (ByVal pwcsName As String, _
  ByVal grfMode As Integer, _
 ByVal stgfmt As STGFMT, _
 ByVal grfAttrs As Integer, _
 ByVal pStgOptions As Integer, _
  ByVal reserved2 As Integer, _
     ByRef riid As Guid, _
  <MarshalAs(UnmanagedType.Interface)> _
  ByRef ppObjectOpen As Object) _
  As Integer

    Declare Unicode Function StgOpenStorage Lib "ole32" _
    (ByVal Name As String, <MarshalAs(UnmanagedType.Interface)> _
     ByVal Priority As IStorage, _
     ByVal mode As Integer, _
         ByVal snbExclude As Integer, _
         ByVal reserved As Integer, _
         ByRef Stg As IStorage) As Integer



    Declare Unicode Function SHCreateStreamOnFile Lib "shlwapi" Alias "SHCreateStreamOnFileW" _
    (ByVal FileName As String, ByVal Flags As Integer, _
     <MarshalAs(UnmanagedType.Interface)> _
     ByRef Stream As IStream) As Integer


    ''' <summary>
    ''' With IntPtr.Zero the function allocates the memory itself; with DeleteOnRelease True that
    ''' memory is freed on the stream's last release, so a handle from GetHGlobalFromStream lives
    ''' only as long as the stream.
    ''' </summary>
    Declare Unicode Function CreateStreamOnHGlobal Lib "ole32" ( _
    ByVal [Global] As IntPtr, _
    <MarshalAs(UnmanagedType.Bool)> ByVal DeleteOnRelease As _
    Boolean, <MarshalAs(UnmanagedType.Interface)> ByRef Stream As IStream) _
    As Integer


    Declare Unicode Function GetHGlobalFromStream Lib "ole32" _
(<MarshalAs(UnmanagedType.Interface)> ByVal pstm As IStream, _
 ByRef phglobal As IntPtr) As Integer

    Declare Unicode Function StgCreateDocfile Lib "ole32" _
    (<MarshalAs(UnmanagedType.LPWStr)> ByVal Name As String, _
     ByVal mode As Integer, _
        ByVal reserved As Integer, _
        ByRef Stg As IStorage) _
        As Integer


    ''' <summary>
    ''' IntPtr overloads hand back and take a raw COM pointer that the runtime does not track, so
    ''' its reference is released with Marshal.Release; the ILockBytes overloads use a wrapped
    ''' object instead.
    ''' </summary>
    Declare Unicode Function CreateILockBytesOnHGlobal Lib "ole32" _
    (ByVal hGlobal As IntPtr, ByVal fDeleteOnRelease As Boolean, _
     ByRef ppLkbyt As IntPtr) As Integer

    Declare Unicode Function CreateILockBytesOnHGlobal Lib "ole32" _
        (ByVal hGlobal As IntPtr, ByVal fDeleteOnRelease As Boolean, _
         ByRef ppLkbyt As ILockBytes) As Integer


    Declare Unicode Function StgCreateDocfileOnILockBytes Lib "ole32" _
    (ByVal plkbyt As IntPtr, ByVal grfMode As Modes, _
     ByVal reserved As Integer, _
     ByRef Storage As IStorage) As Integer

    Declare Unicode Function StgCreateDocfileOnILockBytes Lib "ole32" _
    (<MarshalAs(UnmanagedType.Interface)> ByVal plkbyt As ILockBytes, _
     ByVal grfMode As Modes, _
     ByVal reserved As Integer, _
     ByRef Storage As IStorage) As Integer

    Declare Unicode Function StgOpenStorageOnILockBytes Lib "ole32" _
    (ByVal plkbyt As IntPtr, <MarshalAs(UnmanagedType.Interface)> _
     ByVal Priority As IStorage, ByVal grfMode As Modes, _
     ByVal snbExclude As Integer, ByVal reserved As Integer, _
     ByRef Storage As IStorage) As Integer

    Declare Unicode Function StgOpenStorageOnILockBytes Lib "ole32" _
          (<MarshalAs(UnmanagedType.Interface)> ByVal plkbyt As ILockBytes, _
           <MarshalAs(UnmanagedType.Interface)> _
           ByVal Priority As IStorage, ByVal grfMode As Modes, _
           ByVal snbExclude As Integer, ByVal reserved As Integer, _
           ByRef Storage As IStorage) As Integer


    Declare Unicode Function GetHGlobalFromILockBytes Lib "ole32" _
     (<MarshalAs(UnmanagedType.Interface)> ByVal lkb As ILockBytes, _
      ByRef hGlobal As IntPtr) As Integer


    ''' <summary>
    ''' The Byte array is marshalled as a pointer to its first element and HandleRef keeps psrc's
    ''' owner alive during the copy; cb must not exceed pdst.Length.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="RtlMoveMemory", ExactSpelling:=True)> _
    Public Sub CopyMemory(ByVal pdst As Byte(), ByVal psrc As HandleRef, ByVal cb As Integer)
    End Sub


    Declare Function GlobalSize Lib "kernel32" _
    (ByVal hGlobal As IntPtr) As Integer


    Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" _
(ByVal pdst As IntPtr, ByVal psrc As IntPtr, ByVal cb As Integer)


    ''' <summary>
    ''' Returns S_OK only for a compound file and another code otherwise, so compare with S_OK
    ''' rather than treating the result as a Boolean.
    ''' </summary>
    Declare Unicode Function StgIsStorageFile Lib "ole32" (ByVal Filename As String) As Integer
    Declare Unicode Function ReadClassStg Lib "ole32" (<MarshalAs(UnmanagedType.Interface)> ByVal pStg As IStorage, ByRef pclsid As Guid) As Integer
    Declare Unicode Function WriteClassStg Lib "ole32" (<MarshalAs(UnmanagedType.Interface)> ByVal pStg As IStorage, ByRef pclsid As Guid) As Integer
    Declare Unicode Function ReadClassStm Lib "ole32" (<MarshalAs(UnmanagedType.Interface)> ByVal pStg As IStream, ByRef pclsid As Guid) As Integer
    Declare Unicode Function WriteClassStm Lib "ole32" (<MarshalAs(UnmanagedType.Interface)> ByVal pStg As IStream, ByRef pclsid As Guid) As Integer
End Module
End Namespace
Namespace Ellerix.CommonClasses.StructuredStorage
''' <summary>
''' COM calls these members by vtable slot, so their order must not change; without PreserveSig a
''' failing HRESULT becomes an exception, and Read, Write and Seek return the native bytes-read,
''' bytes-written and new-position values.
''' </summary>
<ComImport(), Guid("0000000c-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IStream

    Function Read(<Out()> ByVal pv As IntPtr, _
                  <[In]()> ByVal cb As Int32) As Int32

    Function Write(<[In]()> ByVal pv As IntPtr, _
                   <[In]()> ByVal cb As Int32) As Int32

    ''' <summary>
    ''' dwOrigin 0 counts from the start, 1 from the current position and 2 from the end, so Seek(0,
    ''' 2) returns the stream length.
    ''' </summary>
    Function Seek(<[In]()> ByVal dlibMove As Int64, _
                  <[In]()> ByVal dwOrigin As Int32) As Int64

    Sub SetSize(<[In]()> ByVal libNewSize As Int64)

    Sub CopyTo(<[In](), MarshalAs(UnmanagedType.Interface)> _
                 ByVal pstm As IStream, _
                 <[In]()> ByVal cb As Int64, _
                 <Out()> ByRef pcbRead As Long, _
                 <Out()> ByRef pcbWritten As Long)

    Sub Commit(<[In]()> ByVal grfCommitFlags As Int32)

    Sub Revert()

    Sub LockRegion(<[In]()> ByVal libOffset As Int64, _
                   <[In]()> ByVal cb As Int64, _
                   <[In]()> ByVal dwLockType As Int32)

    Sub UnlockRegion(<[In]()> ByVal libOffset As Int64, _
                     <[In]()> ByVal cb As Int64, _
                     <[In]()> ByVal dwLockType As Int32)

    Sub Stat(<Out()> ByRef pstatstg As StatStg, _
             <[In]()> ByVal grfStatFlag As StatStg.Flags)

    Function Clone() As <MarshalAs(UnmanagedType.Interface)> IStream

End Interface

''' <summary>
''' The same slot-order rule as IStream applies; ReadAt and WriteAt take absolute offsets and keep
''' no seek pointer.
''' </summary>
<ComImport(), Guid("0000000a-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface ILockBytes

    Function ReadAt(<[In]()> ByVal ulOffset As Long, _
                    <Out()> ByVal pv As IntPtr, _
                    <[In]()> ByVal cb As Integer) As Integer

    Function WriteAt(<[In]()> ByVal ulOffset As Long, _
                     <[In]()> ByVal pv As IntPtr, _
                     <[In]()> ByVal cb As Integer) As Integer

    Sub Flush()

    Sub SetSize(<[In]()> ByVal cb As Long)

    Sub LockRegion(<[In]()> ByVal libOffset As Long, _
                   <[In]()> ByVal cb As Long, _
                   <[In]()> ByVal dwLockType As Integer)

    Sub UnlockRegion(<[In]()> ByVal libOffset As Long, _
                     <[In]()> ByVal cb As Long, _
                     <[In]()> ByVal dwLockType As Integer)

    Sub Stat(<Out()> ByRef pstatstg As StatStg, _
             <[In]()> ByVal grfStatFlag As Integer)

End Interface

<ComImport(), Guid("0000000d-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IEnumSTATSTG
    ''' <summary>
    ''' PreserveSig returns the HRESULT, so reaching the end of the list is not an exception: 0
    ''' means celt items came back and 1 means fewer; rgelt holds one StatStg, so celt should be 1.
    ''' </summary>
    <PreserveSig()> _
    Function [Next](<[In]()> ByVal celt As Integer, _
                    <Out()> ByRef rgelt As StatStg, _
                    <Out()> Optional ByRef pceltFetched As Integer = 0) As Integer

    Sub Skip(<[In]()> ByVal celt As Integer)

    Sub Reset()

    Function Clone() As <MarshalAs(UnmanagedType.Interface)> IEnumSTATSTG
End Interface
End Namespace
