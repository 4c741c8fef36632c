' Declares the enums and the COM interface that Profile uses. ROHAuthMode values are stored as
' integers in the RPC over HTTP proxy authentication property, ProfileOptions is a bit-flag set,
' and IMAPIProfile is the raw interface the section-opening fallbacks cast a native pointer to.
Namespace Ellerix.CommonClasses.Exchange
Partial Public Class Profile

    Public Enum ROHAuthMode
        NTLM = &H2
        Basic = &H1
        Negotiate = &H10
    End Enum

    <Flags()> _
    Public Enum ProfileOptions
        AddPrivateAndPublicStore = &H1
        AddPersonalStore = &H2
        AddOutlookAdderssBook = &H4
        UseDn = &H1000
        UseAdminPrivilege = &H2000
        UseCachedExchangeMode = &H8000
        AddUnicodePersonalStore = &H8
        ''' <summary>
        ''' Combines four flags: &amp;H4000 Or &amp;H2000 Or &amp;H1000 Or &amp;H1 = &amp;H7001,
        ''' which includes UseAdminPrivilege, UseDn and AddPrivateAndPublicStore.
        ''' </summary>
        AsMicrosoftSystemAttendant = &H4000 Or &H2000 Or &H1000 Or &H1
    End Enum

    <Runtime.InteropServices.ComImportAttribute()> _
    <Runtime.InteropServices.Guid("000203F7-0000-0000-c000-000000000046")> _
    <Runtime.InteropServices.InterfaceType(Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)> _
    Private Interface IMAPIProfile
        ''' <summary>
        ''' Method order fixes the vtable slots that follow IUnknown, so these declarations must not
        ''' be reordered or have members inserted before them.
        ''' </summary>
        Function OpenSection(ByRef lpUID As Guid, ByVal ulFlags As UInteger, ByRef lppProfSect As IntPtr) As UInteger
        Function DeleteSection(ByRef lpUID As Guid) As UInteger
    End Interface


End Class
End Namespace
