' Holds Office 365 users collected at one time and answers lookups by object ID, display name, UPN
' and email address. The constructor builds a case-insensitive dictionary on ObjectId for direct
' ID lookups, while the other searches scan the list and return every match without duplicates.
' Users added later go into the list only, so ID lookups see just the users passed to the
' constructor.
Imports Ellerix.MSOL

<Serializable>
Public Class Office365Users


    Private _Users As List(Of MsolUser) = Nothing
    ''' <summary>
    ''' Keyed case-insensitively; users with a null or empty ObjectId are left out.
    ''' </summary>
    Private _usersHashOnID As Dictionary(Of String, MsolUser)
    Private _DateCollected As Date = Date.MinValue


    Public Sub New(ByVal DateCollected As Date, ByVal Users As List(Of MSOL.MsolUser))

        Me._Users = Users
        ' ToDictionary throws if two users share an ObjectId, even one differing only in case, and
        ' a Nothing list throws before anything is stored.
        Me._usersHashOnID = Users.Where(Function(user) Not String.IsNullOrEmpty(user.ObjectId)).ToDictionary(Function(user) user.ObjectId, StringComparer.OrdinalIgnoreCase)
        Me._DateCollected = DateCollected
        Return
    End Sub

    Public ReadOnly Property DateCollected() As Date
        Get
            Return Me._DateCollected
        End Get
    End Property

    Public ReadOnly Property Users() As List(Of MSOL.MsolUser)
        Get
            Return Me._Users
        End Get
    End Property

    Public Sub AppendOffice365User(ByVal User As MsolUser)
        ' List.Contains uses the type's equality, which is by reference unless MsolUser overrides
        ' it. The user is not added to the ObjectId dictionary.
        If Not Me._Users.Contains(User) Then Me._Users.Add(User)
    End Sub

    Public Function FindUserByObjectID(ByVal ObjectID As String) As MsolUser
        ' Visual Basic treats Nothing as equal to String.Empty, so a missing ID throws too.
        If ObjectID = String.Empty Then Throw New Exception("A ObjectID is required")
        If Me._usersHashOnID.ContainsKey(ObjectID) Then
            Return Me._usersHashOnID(ObjectID)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches the whole display name exactly, ignoring case; users without a display name are
    ''' skipped.
    ''' </summary>
    Public Function FindUserBasedOnDisplayName(ByVal DisplayName As String) As List(Of MsolUser)
        If DisplayName = String.Empty Then Throw New Exception("A DisplayName is required")
        If Me._Users Is Nothing Then Throw New MissingFieldException("The underlying users collection is null")

        Dim Data As New List(Of MsolUser)
        For Each User As MsolUser In Me._Users
            If Not User.DisplayName Is Nothing Then
                If User.DisplayName.ToLower = DisplayName.ToLower Then
                    If Not Data.Contains(User) Then
                        Data.Add(User)
                    End If
                End If
            End If
        Next

        Return Data
    End Function

    Public Function findUserBasedOnUPN(ByVal Upn As String) As List(Of MsolUser)
        If Upn = String.Empty Then Throw New Exception("A Upn is required")
        If Me._Users Is Nothing Then Throw New MissingFieldException("The underlying users collection is null")

        Dim Data As New List(Of MsolUser)
        For Each User As MsolUser In Me._Users
            If Not User.UserPrincipalName Is Nothing Then
                If User.UserPrincipalName.ToLower = Upn.ToLower Then
                    If Not Data.Contains(User) Then
                        Data.Add(User)
                    End If
                Else
                    If Upn.Contains("@") Then
                        If User.UserPrincipalName.ToLower.StartsWith(Upn.ToLower.Split("@"c)(0)) Then
                            If Not Data.Contains(User) Then
                                Data.Add(User)
                            End If
                        End If
                    Else
                        If User.UserPrincipalName.ToLower.StartsWith(Upn.ToLower) Then
                            If Not Data.Contains(User) Then
                                Data.Add(User)
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return Data
    End Function

    Public Function FindUserBasedOnEmailAddress(ByVal EmailAddress As String) As List(Of MsolUser)
        If EmailAddress = String.Empty Then Throw New Exception("An email address is required")
        If Me._Users Is Nothing Then Throw New MissingFieldException("The underlying users collection is null")

        Dim Data As New List(Of MsolUser)
        For Each User As MsolUser In Me._Users
            If User.ProxyAddresses IsNot Nothing Then
                ' A proxy address matches if it contains the input as a substring or, when both
                ' have "@", if their local parts agree.
                For Each email As String In User.ProxyAddresses
                    If email.ToLower.Contains(EmailAddress.ToLower) Then
                        If Not Data.Contains(User) Then
                            Data.Add(User)
                        End If
                    Else
                        If EmailAddress.Contains("@") AndAlso email.Contains("@") Then
                            If email.ToLower.StartsWith("smtp:") Then
                                If email.ToLower.Split("@"c)(0) = "smtp:" & EmailAddress.ToLower.Split("@"c)(0) Then
                                    If Not Data.Contains(User) Then
                                        Data.Add(User)
                                    End If
                                End If
                            Else
                                If email.ToLower.Split("@"c)(0) = EmailAddress.ToLower.Split("@"c)(0) Then
                                    If Not Data.Contains(User) Then
                                        Data.Add(User)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            If User.AlternateEmailAddresses IsNot Nothing Then
                ' Alternate addresses need an exact match or an equal local part; there is no
                ' substring test here.
                For Each email As String In User.AlternateEmailAddresses
                    If email.ToLower = EmailAddress.ToLower Then
                        If Not Data.Contains(User) Then
                            Data.Add(User)
                        End If
                    Else
                        If EmailAddress.Contains("@") AndAlso email.Contains("@") Then
                            If email.ToLower.Split("@"c)(0) = EmailAddress.ToLower.Split("@"c)(0) Then
                                If Not Data.Contains(User) Then
                                    Data.Add(User)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next

        Return Data
    End Function

End Class
