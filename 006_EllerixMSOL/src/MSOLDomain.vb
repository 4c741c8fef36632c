' Describes one tenant domain, with its verification status and a flag set of the services it is
' enabled for. It is built from a ComplexType through the conversion operators.
Imports Ellerix.Proxies

<Serializable()> _
Public Class MSOLDomain
    Public Enum DomainStatus
        Unverified = 0
        Verified = 1
        PendingDeletion = 2
    End Enum

    ''' <summary>
    ''' Capabilities combine with Or; for example, Email Or Sharepoint is 3. No member uses 32 or
    ''' 64.
    ''' </summary>
    <Flags()> _
    Public Enum DomainCapabilities
        None = 0
        Email = 1
        Sharepoint = 2
        OfficeCommunicationsOnline = 4
        SharepointDefault = 8
        FullRedelegation = 16
        SharePointPublic = 128
        OrgIdAuthentication = 256
        Yammer = 512
        Intune = 1024
        ''' <summary>
        ''' Because Or ignores repeats, listing SharepointDefault twice adds nothing, and All is
        ''' 1+2+4+8+16+128+256+512+1024 = 1951.
        ''' </summary>
        All = Email Or Sharepoint Or OfficeCommunicationsOnline Or SharepointDefault Or FullRedelegation Or SharepointDefault _
            Or SharePointPublic Or OrgIdAuthentication Or Yammer Or Intune
    End Enum

    ''' <summary>
    ''' Displayname of the domain having a Top Level Domain
    ''' </summary>
    Public Name As String
    Public IsDefault As Boolean
    Public IsInitial As Boolean
    Public Status As DomainStatus
    Public RootDomain As String
    Public VerificationMethod As String
    Public Capabilities As DomainCapabilities
    Public Authentication As String


    Public Shared Widening Operator CType(ByVal obj As TypelessObject) As MSOLDomain
        If TypeOf (obj) Is ComplexType Then
            Return CType(obj, ComplexType)
        Else
            Throw New NotSupportedException("Cannot convert type '" & obj.GetType().Name & "' to MSOLDomain")
        End If
    End Operator

    Public Shared Widening Operator CType(ByVal obj As ComplexType) As MSOLDomain
        Dim result As New MSOLDomain
        obj.PropsToFields(result)
        Return result
    End Operator

    Public Sub New(ByVal Name As String)
        Me.Name = Name
    End Sub

    ''' <summary>
    ''' This constructor is required: declaring New(Name) removes the implicit one, and the
    ''' ComplexType operator calls New MSOLDomain with no arguments.
    ''' </summary>
    Public Sub New()
        'nothing to do
    End Sub
End Class
