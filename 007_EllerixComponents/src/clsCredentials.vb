Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography

''' <summary>
''' The local credential store: the saved connections of the current user, kept in one file under
''' the user's application data folder and protected for that user.
''' </summary>
Public Class clsCredentials
    Implements IEnumerable(Of Connection)

    Private _connections As New List(Of Connection)

    Private Shared ReadOnly Property StoreFile As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Ellerix", "Credentials.dat")
        End Get
    End Property

    ''' <summary>
    ''' Reads the store; with no file yet the store is empty.
    ''' </summary>
    Public Shared Function Load() As clsCredentials
        Dim creds As New clsCredentials
        If File.Exists(StoreFile) Then
            Using ms As New MemoryStream(ProtectedData.Unprotect(File.ReadAllBytes(StoreFile), Nothing, DataProtectionScope.CurrentUser))
                creds._connections = DirectCast(New BinaryFormatter().Deserialize(ms), List(Of Connection))
            End Using
        End If
        Return creds
    End Function

    Public Sub Save()
        Directory.CreateDirectory(Path.GetDirectoryName(StoreFile))
        Using ms As New MemoryStream
            Dim f As New BinaryFormatter
            f.Serialize(ms, _connections)
            File.WriteAllBytes(StoreFile, ProtectedData.Protect(ms.ToArray, Nothing, DataProtectionScope.CurrentUser))
        End Using
    End Sub

    Public Function AddCredential(ByVal username As String, ByVal password As String, ByVal server As String) As Connection
        Dim c As New Connection(server, username, password)
        _connections.Add(c)
        Return c
    End Function

    Public Sub Remove(ByVal credential As Connection)
        _connections.Remove(credential)
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of Connection) Implements IEnumerable(Of Connection).GetEnumerator
        Return _connections.GetEnumerator
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class
