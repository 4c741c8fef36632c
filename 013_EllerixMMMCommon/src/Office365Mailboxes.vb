
''' <summary>
''' Keeps a list of Office 365 mailboxes with the time they were collected, and finds one mailbox by
''' user principal name or by external directory object ID. Both lookups scan the list in order and
''' return the first match, ignoring case, or Nothing if there is none.
''' </summary>
<Serializable>
Public Class Office365Mailboxes


    Private _Users As List(Of Ellerix.MSOL.Office365Mailbox) = Nothing
    Private _DateCollected As Date = Date.MinValue


    Public Sub New(ByVal DateCollected As Date, ByVal Users As List(Of MSOL.Office365Mailbox))

        Me._Users = Users
        Me._DateCollected = DateCollected
        Return
    End Sub

    Public ReadOnly Property DateCollected() As Date
        Get
            Return Me._DateCollected
        End Get
    End Property


    Public ReadOnly Property Users() As List(Of MSOL.Office365Mailbox)
        Get
            Return Me._Users
        End Get
    End Property

    Public Function FindByUPN(ByVal UPN As String) As Ellerix.MSOL.Office365Mailbox
        ' A Nothing argument also counts as empty here and throws.
        If UPN = String.Empty Then Throw New Exception("A UPN is required")
        If Me._Users Is Nothing Then Throw New MissingFieldException("The underlying users collection is null")

        Dim Data As Ellerix.MSOL.Office365Mailbox = Nothing
        For Each User As Ellerix.MSOL.Office365Mailbox In Me._Users
            If User.UserPrincipalName.ToLower = UPN.ToLower Then
                Data = User
                Exit For
            End If
        Next

        Return Data
    End Function

    Public Function FindByID(ByVal Id As String) As Ellerix.MSOL.Office365Mailbox
        If Id = String.Empty Then Throw New Exception("A Id is required")
        If Me._Users Is Nothing Then Throw New MissingFieldException("The underlying users collection is null")

        Dim Data As Ellerix.MSOL.Office365Mailbox = Nothing
        For Each User As Ellerix.MSOL.Office365Mailbox In Me._Users
            ' Mailboxes without an external directory object ID are skipped rather than compared.
            If User.ExternalDirectoryObjectId IsNot Nothing AndAlso User.ExternalDirectoryObjectId.ToLower = Id.ToLower Then
                Data = User
                Exit For
            End If
        Next

        Return Data
    End Function


End Class
