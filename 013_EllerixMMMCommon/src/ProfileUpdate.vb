' Describes one profile update result file and reads its workstation, profile name, user name and
' success status from the dot-separated file name. Parsing is lazy and runs the first time one of
' these values is read while still empty. The constructor captures only the path, name and last
' write time in UTC. LogFilePath derives a log path from the workstation, and DoLVView turns the
' values into four list-view sub-items.
Imports System.IO
Imports Infragistics.Win.UltraWinListView

<Serializable>
Public Class ProfileUpdate

    Private _Workstation As String = String.Empty
    Private _ProfileName As String = String.Empty
    ''' <summary>
    ''' Starts as Nothing, which Visual Basic treats as equal to String.Empty, so the first read of
    ''' UserName triggers parsing.
    ''' </summary>
    Private _UserName As String
    Private _StatusDate As Date = Date.MinValue
    Private _Status As ProfileUpdateStatus = ProfileUpdateStatus.None
    Private _key As String = String.Empty
    Private _LogFilePath As String = String.Empty
    Private _DataPath As String = String.Empty

    Public ReadOnly Property Workstation As String
        Get
            If Me._Workstation = String.Empty Then
                ParseFile()
            End If

            Return Me._Workstation
        End Get
    End Property


    Public ReadOnly Property ProfileName As String
        Get
            If Me._ProfileName = String.Empty Then
                ParseFile()
            End If

            Return Me._ProfileName
        End Get
    End Property
    Public ReadOnly Property UserName As String
        Get
            If Me._UserName = String.Empty Then
                ParseFile()
            End If
            Return Me._UserName
        End Get
    End Property

    Public ReadOnly Property StatusDateUTC As Date
        Get
            Return Me._StatusDate
        End Get
    End Property

    Public ReadOnly Property Status As ProfileUpdateStatus
        Get
            ' If parsing never sets a status, it stays None and each read parses again.
            If Me._Status = ProfileUpdateStatus.None Then
                ParseFile()
            End If
            Return Me._Status
        End Get
    End Property
    Public ReadOnly Property Key As String
        Get
            Return Me._key
        End Get
    End Property

    ''' <summary>
    ''' If available, returns the log file path of the just completed user profile update
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LogFilePath() As String
        Get
            If Me._LogFilePath = String.Empty Then
                If Me._Workstation = String.Empty Then
                    ParseFile()
                End If

                If Me._Workstation <> String.Empty Then
                    ' Replaces the file name within the full path; for example,
                    ' C:\data\p.WS01.SUCCESS.Default.user1 becomes C:\data\WS01.log. Every
                    ' occurrence of the name in the path is replaced.
                    Me._LogFilePath = Me._DataPath.Replace(Me.Key, Me._Workstation & ".log")
                End If
            End If

            Return Me._LogFilePath
        End Get
    End Property

    ''' <summary>
    ''' If available, returns the data file path of the just completed user profile update
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DataPath() As String
        Get
            Return Me._DataPath
        End Get
    End Property

    Public Sub New(ByVal File As FileSystemInfo)
        ' A Nothing file leaves every field empty, so parsing does nothing and the status stays
        ' None.
        If File IsNot Nothing Then
            Me._DataPath = File.FullName
            Me._key = File.Name
            Me._StatusDate = File.LastWriteTimeUtc
        End If
    End Sub

    Private Sub ParseFile()
        Try
            If Me._key <> String.Empty Then
                If Me._key.Contains(".") Then
                    ' Expected layout: part 1 is the workstation, part 2 the status, part 3 the
                    ' profile and part 4 the user; part 0 is ignored. A name with fewer than five
                    ' parts throws on indexing, the Catch swallows it, and fields set before that
                    ' point keep their values.
                    Dim Details As String() = Me._key.Split("."c)
                    If Details IsNot Nothing AndAlso Details.Length <> 0 Then
                        Me._Workstation = Details(1)
                        Me._ProfileName = Details(3)
                        Me._UserName = Details(4)
                        ' Any status part that does not start with SUCCESS, in any case, counts as
                        ' failed.
                        If Details(2).ToUpper.StartsWith("SUCCESS") Then
                            Me._Status = ProfileUpdateStatus.Success
                        Else
                            Me._Status = ProfileUpdateStatus.Failed
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function DoLVView() As System.Array
        Dim NewData(3) As UltraListViewSubItem
        For X As Integer = 0 To 3
            NewData(X) = New UltraListViewSubItem()
        Next

        NewData(0).Value = Me.ProfileName
        NewData(1).Value = Me.UserName
        ' The stored UTC write time is converted to local time for display.
        NewData(2).Value = Me.StatusDateUTC.ToLocalTime
        ' Shows the enum member's name, for example "Success".
        NewData(3).Value = System.Enum.GetName(GetType(ProfileUpdateStatus), Me.Status)

        Return NewData
    End Function
End Class
