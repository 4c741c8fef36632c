' Stand-in for the Active DS Type Library (COM interop "ActiveDs"): the security descriptor, its
' access control list and entries, and the ADS_* values that the project calls; plain objects that
' hold what is set on them. The directory stand-in hands out no nTSecurityDescriptor.
Namespace ActiveDs

    Public Enum ADS_RIGHTS_ENUM
        ADS_RIGHT_DS_WRITE_PROP = &H20
    End Enum

    Public Enum ADS_ACETYPE_ENUM
        ADS_ACETYPE_ACCESS_ALLOWED_OBJECT = 5
    End Enum

    Public Enum ADS_FLAGTYPE_ENUM
        ADS_FLAG_OBJECT_TYPE_PRESENT = 1
    End Enum

    Public Class AccessControlEntry
        Public Property Trustee As String
        Public Property AccessMask As Integer
        Public Property AceFlags As Integer
        Public Property AceType As Integer
        Public Property Flags As Integer
        Public Property ObjectType As String
    End Class

    Public Class AccessControlList

        Private ReadOnly _aces As New List(Of Object)

        Public Sub AddAce(ByVal ace As Object)
            _aces.Add(ace)
        End Sub
    End Class

    Public Class SecurityDescriptor
        Public Property DiscretionaryAcl As Object = New AccessControlList
    End Class

End Namespace
