' Holds the profile's name and lifecycle: construction with a generated or validated name,
' deletion, session creation, and listing of the profile names on the machine. Profiles runs its
' own MAPI initialization and profile admin and uninitializes in its Finally, and Exists is a
' case-insensitive search of that list.
Namespace Ellerix.CommonClasses.Exchange
Partial Public Class Profile

    Private _exists As Boolean
    ''' <summary>
    ''' Each read lists every profile again through Profiles, using the same registry key and thread
    ''' flag.
    ''' </summary>
    Public ReadOnly Property Exists(Optional ByVal RegKey As Microsoft.Win32.RegistryKey = Nothing, Optional ByVal CalledFromOtherThanMainThread As Boolean = False) As Boolean
        Get
            For Each profilename In Profiles(RegKey, CalledFromOtherThanMainThread)
                If profilename.Equals(_name, StringComparison.OrdinalIgnoreCase) Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    Protected _name As String
    ''' <summary>
    ''' Do not use [Square] Brackets in your Profilename because MS does not really do that
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Private _options As ProfileOptions
    Private _pSTFile As String
    Private _mailbox As String
    Private _exchangeServer As String
    ''' <summary>
    ''' Set only by BeginProfileAdministration and cleared by EndProfileAdministration; every
    ''' section, service and provider accessor checks it.
    ''' </summary>
    Private _IsAdministering As Boolean
    ''' <summary>
    ''' Nothing until IsModernAuthProfile first runs, then holds its cached answer for this
    ''' instance.
    ''' </summary>
    Private _isModernAuthProfile As Boolean?

    Public Sub New()
        MyBase.New(False)
        ' The default name is a GUID with its dashes removed, 32 hex digits.
        _name = Guid.NewGuid.ToString.Replace("-", "")
    End Sub

    Public Sub New(ByVal Name As String)
        MyBase.New(False)
        ' Only this constructor rejects brackets; the Name setter assigns without repeating the
        ' check.
        If Name.Contains("[") OrElse Name.Contains("]") Then
            Throw New NotSupportedException("MAPI Does not support Profile names with [Square Brackets] in the name.")
        End If
        _name = Name
    End Sub

    Public Function Delete() As MapiResult
        Try
            ' Failures come back in the MapiResult instead of being thrown.
            MAPI33.Helpers.Profile.Delete(_name)
            Return New MapiResult()
        Catch ex As Exception
            Return New MapiResult(False, ex)
        End Try
    End Function

    Public Function GetSession() As Session
        Return New Session(Me, False)
    End Function

    ''' <summary>
    ''' Returns the display names from the profile table. Inside the Finally, Profiles is the
    ''' function's return variable, so any path that never reached Return, such as a failed
    ''' AdminProfiles or GetProfileTable, yields an empty array. Exceptions are not caught and still
    ''' propagate after Utility.Uninitialize runs.
    ''' </summary>
    Public Shared Function Profiles(Optional ByVal ProfileKey As Microsoft.Win32.RegistryKey = Nothing, Optional ByVal CalledFromOtherThanMainThread As Boolean = False) As String()
        Try
            Utility.Initialize(ProfileKey, CalledFromOtherThanMainThread, False)
            Dim ProfAdmin As MAPI33.IProfAdmin
            Dim hr = MAPI33.MAPI.AdminProfiles(0, ProfAdmin)
            If hr = MAPI33.Error.Success Then
                Using ProfAdmin
                    Dim tbl As MAPI33.IMAPITable
                    hr = CType(ProfAdmin, __MAPI33__INTERNALS__.ProfAdmin).GetProfileTable(0, tbl)
                    If hr = MAPI33.Error.Success Then
                        Using tbl
                            Return Utility.GetListFromTable(Of String)(tbl, StringTags.PR_DISPLAY_NAME_A, Nothing, 200, Nothing)
                        End Using
                    End If
                End Using
            End If
        Finally
            If Profiles Is Nothing Then Profiles = New String() {}
            Utility.Uninitialize(False)
        End Try
    End Function

End Class
End Namespace
