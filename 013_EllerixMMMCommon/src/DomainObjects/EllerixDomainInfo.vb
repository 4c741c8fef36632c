Namespace DomainObjects
    ''' <summary>
    ''' Facts about a domain controller's domain and forest, read once when the controller is set
    ''' up with extended information. Errors while reading leave the remaining values unset.
    ''' </summary>
    <Serializable()> Public Class EllerixDomainInfo
        Private _DCMemberofDomain As String
        Private _ForestMode As System.DirectoryServices.ActiveDirectory.ForestMode
        Private _ForestName As String
        Private _TotalDcs As Integer = 0

        ''' <summary>
        ''' GetExtendedInfo is what the controller was asked for; the role owners it would add are
        ''' not kept here.
        ''' </summary>
        Sub New(ByVal DC As System.DirectoryServices.ActiveDirectory.DomainController, ByVal PDC As EllerixDomainController, ByVal GetExtendedInfo As Boolean)
            If DC Is Nothing OrElse PDC Is Nothing Then
                Throw New System.NotSupportedException
            End If
            Try
                Me._DCMemberofDomain = DC.Domain.Name
                Me._ForestMode = DC.Forest.ForestMode
                Me._ForestName = DC.Forest.Name
                Me._TotalDcs = DC.Domain.DomainControllers.Count
            Catch ex As Exception

            End Try
        End Sub

        Public ReadOnly Property DCMemberofDomain() As String
            Get
                Return _DCMemberofDomain
            End Get
        End Property

        Public ReadOnly Property ForestMode() As System.DirectoryServices.ActiveDirectory.ForestMode
            Get
                Return _ForestMode
            End Get
        End Property

        Public ReadOnly Property ForestName() As String
            Get
                Return _ForestName
            End Get
        End Property

        Public ReadOnly Property TotalDCs() As Integer
            Get
                Return _TotalDcs
            End Get
        End Property
    End Class
End Namespace
