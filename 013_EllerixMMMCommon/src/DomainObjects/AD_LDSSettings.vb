Imports Ellerix.MMMCommon.DomainObjects

Namespace DomainObjects
    ''' <summary>
    ''' Keeps connection information about ADLDS
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class AD_LDSSettings
        ''' <summary>
        ''' This stays Nothing until set. While it is Nothing, the full-path form of every DN
        ''' property returns the bare DN.
        ''' </summary>
        Private _ADLDSConnectionInfo As EllerixADHelperClass.EllerixADHelper.ADLds.ADLDSInfo = Nothing
        ''' <summary>
        ''' Represents the full ldap path to the partition where the object outside of the organization container exists in the Source AD. It should not be overwritten and is an internal property used internally
        ''' </summary>
        ''' <remarks>this is the LDAP path for the contaienrs that are outside the organization units</remarks>
        Private _ADLDS_SourceORGDN As String = String.Empty
        ''' <summary>
        ''' Represents the full ldap path to the partition where the object outside of the organization container exists in the Target AD. It should not be overwritten and is an internal property used internally
        ''' </summary>
        ''' <remarks>Full path to the existing domain on the ADLDS server. this path is used to read parent object</remarks>
        Private _ADLDS_TargetOrgDN As String = String.Empty
        ''' <summary>
        ''' All DN fields start as String.Empty, so the getters return Nothing only if Nothing is
        ''' assigned.
        ''' </summary>
        Private _ADLDS_SourceADDn As String = String.Empty
        Private _ADLDS_TargetADDn As String = String.Empty
        Private _ADLDS_ConsoleDN As String = String.Empty
        Private _ADLDS_BatchDN As String = String.Empty


        Public Property ADLDS_BatchDN(Optional ByVal GetFullLDAPPath As Boolean = False) As String
            Get
                If GetFullLDAPPath = False Then Return _ADLDS_BatchDN

                Return ReturnFullLDAPPath() + _ADLDS_BatchDN
            End Get
            Set(ByVal value As String)
                _ADLDS_BatchDN = value
            End Set
        End Property

        Public Property ADLDS_ConsoleDN(Optional ByVal GetFullLDAPPath As Boolean = False) As String
            Get
                If GetFullLDAPPath = False Then Return _ADLDS_ConsoleDN

                Return ReturnFullLDAPPath() + _ADLDS_ConsoleDN
            End Get
            Set(ByVal value As String)
                _ADLDS_ConsoleDN = value
            End Set
        End Property

        Public Property ADLDS_SourceADDn(Optional ByVal GetFullLDAPPath As Boolean = False) As String
            Get
                If GetFullLDAPPath = False Then Return _ADLDS_SourceADDn

                Return ReturnFullLDAPPath() + _ADLDS_SourceADDn
            End Get
            Set(ByVal value As String)
                _ADLDS_SourceADDn = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set the full path to the partition where the object outside of the organization container exists in the Source AD. It should not be overwritten and is an internal property used internally
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>keeps the full ldap path to the container in source that contains objects outside of the organization container.
        ''' this is the domain partition of the OU that contains the root of organization</remarks>
        Public Property ADLDS_SourceORGDN(Optional ByVal GetFullLDAPPath As Boolean = False) As String
            Get
                If GetFullLDAPPath = False Then Return _ADLDS_SourceORGDN
                Return ReturnFullLDAPPath() + _ADLDS_SourceORGDN
            End Get
            Set(ByVal value As String)
                _ADLDS_SourceORGDN = value
            End Set

        End Property

        Public Property ADLDS_TargetADDn(Optional ByVal GetFullLDAPPath As Boolean = False) As String
            Get
                If GetFullLDAPPath = False Then Return _ADLDS_TargetADDn

                Return ReturnFullLDAPPath() + _ADLDS_TargetADDn
            End Get
            Set(ByVal value As String)
                _ADLDS_TargetADDn = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set the full path to the partition where the object outside of the organization container exists in the Target AD. It should not be overwritten and is an internal property used internally
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ADLDS_TargetOrgDN(Optional ByVal GetFullLDAPPath As Boolean = False) As String
            Get
                If GetFullLDAPPath = False Then Return _ADLDS_TargetOrgDN
                Return ReturnFullLDAPPath() + _ADLDS_TargetOrgDN
            End Get
            Set(ByVal value As String)
                _ADLDS_TargetOrgDN = value
            End Set
        End Property

        ''' <summary>
        ''' As a field of a Serializable class, the assigned object must itself be serializable for
        ''' this class to serialize.
        ''' </summary>
        Public Property ADLDSConnectionInfo() As EllerixADHelperClass.EllerixADHelper.ADLds.ADLDSInfo
            Get

                Return _ADLDSConnectionInfo
            End Get
            Set(ByVal value As EllerixADHelperClass.EllerixADHelper.ADLds.ADLDSInfo)
                _ADLDSConnectionInfo = value
            End Set
        End Property

        Private Function ReturnFullLDAPPath() As String

            If _ADLDSConnectionInfo IsNot Nothing Then
                Return "LDAP://" + _ADLDSConnectionInfo.ServerName + ":" + _ADLDSConnectionInfo.Port.ToString + "/"
            End If
            Return String.Empty
        End Function
    End Class
End Namespace
