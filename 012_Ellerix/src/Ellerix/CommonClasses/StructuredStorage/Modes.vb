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
