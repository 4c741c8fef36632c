Namespace Ellerix.CommonClasses.StructuredStorage

    ''' <summary>The STGM flags storages and streams are created and opened with.</summary>
    <Flags()> Public Enum Modes As Integer
        AccessRead = &H0
        AccessWrite = &H1
        AccessReadWrite = &H2
        ShareDenyNone = &H40
        ShareDenyRead = &H30
        ShareDenyWrite = &H20
        ShareExclusive = &H10
        Priority = &H40000
        Create = &H1000
        Convert = &H20000
        FailIfThere = &H0
        ModeDirect = &H0
        ModeTransacted = &H10000
        NoScratch = &H100000
        NoSnapshot = &H200000
        Simple = &H8000000
        DirectSWMR = &H400000
        DeleteOnRelease = &H4000000
    End Enum

End Namespace

Namespace Ellerix.CommonClasses.StructuredStorage

    ''' <summary>What IStorage.Stat and IStream.Stat report about a storage or stream.</summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Unicode)>
    Public Structure StatStg
        Public Enum Flags As Integer
            [Default] = 0
            NoName = 1
            NoOpen = 2
        End Enum
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> Public pwcsName As String
        Public type As Integer
        Public cbSize As Long
        Public mtime As Runtime.InteropServices.ComTypes.FILETIME
        Public ctime As Runtime.InteropServices.ComTypes.FILETIME
        Public atime As Runtime.InteropServices.ComTypes.FILETIME
        Public grfMode As Modes
        Public grfLocksSupported As Integer
        Public clsid As Guid
        Public grfStateBits As Integer
        Public reserved As Integer
    End Structure

End Namespace

Namespace Ellerix.CommonClasses.StructuredStorage

    ''' <summary>The COM structured storage interface (a storage of a compound file), in its
    ''' vtable order.</summary>
    <Runtime.InteropServices.ComImport()>
    <Runtime.InteropServices.Guid("0000000B-0000-0000-C000-000000000046")>
    <Runtime.InteropServices.InterfaceType(Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface IStorage
        Sub CreateStream(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, ByVal grfMode As Modes, ByVal reserved1 As Integer, ByVal reserved2 As Integer, ByRef ppstm As IStream)
        Sub OpenStream(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, ByVal reserved1 As IntPtr, ByVal grfMode As Modes, ByVal reserved2 As Integer, ByRef ppstm As IStream)
        Sub CreateStorage(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, ByVal grfMode As Modes, ByVal reserved1 As Integer, ByVal reserved2 As Integer, ByRef ppstg As IStorage)
        Sub OpenStorage(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, ByVal pstgPriority As IStorage, ByVal grfMode As Modes, ByVal snbExclude As IntPtr, ByVal reserved As Integer, ByRef ppstg As IStorage)
        Sub CopyTo(ByVal ciidExclude As Integer, ByVal rgiidExclude As Guid(), ByVal snbExclude As IntPtr, ByVal pstgDest As IStorage)
        Sub MoveElementTo(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, ByVal pstgDest As IStorage, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsNewName As String, ByVal grfFlags As MoveFlags)
        Sub Commit(ByVal grfCommitFlags As CommitFlags)
        Sub Revert()
        Sub EnumElements(ByVal reserved1 As Integer, ByVal reserved2 As IntPtr, ByVal reserved3 As Integer, ByRef ppenum As IEnumSTATSTG)
        Sub DestroyElement(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String)
        Sub RenameElement(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsOldName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsNewName As String)
        Sub SetElementTimes(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal pwcsName As String, ByRef pctime As Runtime.InteropServices.ComTypes.FILETIME, ByRef patime As Runtime.InteropServices.ComTypes.FILETIME, ByRef pmtime As Runtime.InteropServices.ComTypes.FILETIME)
        Sub SetClass(ByRef clsid As Guid)
        Sub SetStateBits(ByVal grfStateBits As Integer, ByVal grfMask As Integer)
        Sub Stat(ByRef pstatstg As StatStg, ByVal grfStatFlag As StatStg.Flags)
    End Interface

End Namespace
