' Stores settings for each product name in Active Directory as key and value strings on the url
' attribute of a per-product container. These containers sit under a CN=Ellerix container inside
' the given Exchange configuration location. The constructor finds or creates that Ellerix
' container and keeps it open as the root for every later call. GetSettings and SaveSettings each
' find or create the product's child container, read or write its stored list, and close the child
' before returning. Dispose closes the root, so settings calls belong before it.
Imports System.DirectoryServices
Imports Ellerix.Migration.Staging.LDAP

Public Class SolutionSettings
    Implements IDisposable
#Region "Declares"
    Private _ExchangeConfigLocation As String = String.Empty
    Private _RootContainer As DirectoryEntry = Nothing
    Private Const StorageProperty As String = "url"
    ''' <summary>
    ''' Separates key from value. A key or value containing this character is still written by
    ''' SaveSettings, but GetSettings skips it because the split then gives more than two parts.
    ''' </summary>
    Private Const propDelim As String = "≥"
    Private disposedValue As Boolean
#End Region
#Region "Constuctor"
    Public Sub New(ByVal DomainController As String, ByVal port As Integer, ByVal UserName As String, ByVal Domain As String, ByVal Passsword As String, ByVal ExchangeConfigLocation As String)
        'Build top level container
        Dim ExchangeDirAp As DirectoryEntry = LDAP.Common.GetAdObject("LDAP://" & DomainController & ":" & port.ToString & "/" & ExchangeConfigLocation, Domain, UserName, Passsword, False, False, Nothing)
        _ExchangeConfigLocation = "LDAP://" & DomainController & ":" & port.ToString & "/" & ExchangeConfigLocation
        Dim ellerixContainer As DirectoryEntry = Nothing
        ' Find is repeated after the test because TestForObject disposes the entry it finds. Any
        ' lookup error counts as absent and leads to an Add.
        If TestForObject(ExchangeDirAp, "CN=Ellerix") Then
            ellerixContainer = ExchangeDirAp.Children.Find("CN=" & "Ellerix")
        Else
            ellerixContainer = ExchangeDirAp.Children.Add("CN=" & "Ellerix", "Container")
            LDAP.Common.SetProp(ellerixContainer, "adminDescription", "This object supports the Ellerix migration solutions and should not be removed", False)
            LDAP.Common.SetProp(ellerixContainer, "displayName", "Ellerix", True)
        End If
        ' The root stays open for the object's lifetime and is closed only in Dispose. The parent
        ' binding below can be closed because only the child is kept.
        Me._RootContainer = ellerixContainer

        ExchangeDirAp.Close()
        ExchangeDirAp.Dispose()

    End Sub
#End Region
#Region "Public methods"
    Public Function GetSettings(ByVal ProductName As String) As Dictionary(Of String, String)
        Dim rv As New Dictionary(Of String, String)


        Dim Container As DirectoryEntry = Nothing
        If TestForObject(_RootContainer, "CN=" & ProductName) Then
            Container = _RootContainer.Children.Find("CN=" & ProductName)
        Else
            Container = _RootContainer.Children.Add("CN=" & ProductName, "Container")
            LDAP.Common.SetProp(Container, "adminDescription", "This object supports the Ellerix migration solutions and should not be removed", False)
            LDAP.Common.SetProp(Container, "displayName", ProductName, True)
        End If
        If Container.Properties.Contains(StorageProperty) Then
            Dim StoredValues As Object = LDAP.Common.GetProp(Container, StorageProperty, True)
            For Each c As String In StoredValues
                If c.Contains(propDelim) Then
                    Dim d() As String = c.Split(CChar(propDelim))
                    If d.Length = 2 Then
                        ' Duplicate keys keep the last stored value. Keys and values are trimmed,
                        ' so an entry " Port ≥ 389 " yields key Port and value 389.
                        If rv.ContainsKey(d(0).Trim) Then
                            rv.Remove(d(0).Trim)
                        End If
                        rv.Add(d(0).Trim, d(1).Trim)
                    End If
                End If
            Next
        Else
            ' A container without the attribute gets a marker entry and is committed, and this
            ' call returns an empty dictionary. Later reads return the marker under the key
            ' __TestProp.
            Container.Properties(StorageProperty).Add("__TestProp" & propDelim & Date.Now.ToString)
            Container.CommitChanges()
        End If
        Container.Close()
        Container.Dispose()
        Return rv
    End Function
    Public Sub SaveSettings(ByVal ProductName As String, ByVal Settings As Dictionary(Of String, String))
        Dim Container As DirectoryEntry = Nothing
        If TestForObject(_RootContainer, "CN=" & ProductName) Then
            Container = _RootContainer.Children.Find("CN=" & ProductName)
        Else
            Container = _RootContainer.Children.Add("CN=" & ProductName, "Container")
            LDAP.Common.SetProp(Container, "adminDescription", "This object supports the Ellerix migration solutions and should not be removed", False)
            LDAP.Common.SetProp(Container, "displayName", ProductName, True)
        End If

        Dim NewVals As New List(Of String)
        For Each kvp As KeyValuePair(Of String, String) In Settings
            ' Builds one string per entry; key Port with value 389 becomes Port≥389, and the whole
            ' array goes to SetProp in a single call.
            NewVals.Add(kvp.Key & propDelim & kvp.Value)
        Next
        LDAP.Common.SetProp(Container, StorageProperty, NewVals.ToArray, True)

        Container.Close()
        Container.Dispose()


        NewVals.Clear()

    End Sub
#End Region
#Region "private methods"
    ''' <summary>
    ''' Returns True only when Find returns an entry. Any exception, including a missing child,
    ''' gives False, and the found entry is closed, so callers must Find again.
    ''' </summary>
    Private Function TestForObject(ByVal Location As DirectoryEntry, ByVal Name As String) As Boolean
        Try
            Dim TestObj As DirectoryEntry = Location.Children.Find(Name)
            If TestObj IsNot Nothing Then
                TestObj.Close()
                TestObj.Dispose()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region
#Region "IDisposable Support"
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _RootContainer IsNot Nothing Then
                    Try
                        Me._RootContainer.Close()
                        Me._RootContainer.Dispose()
                    Catch ex As Exception

                    End Try
                End If
            End If

        End If
        ' Set even when disposing is False, so a second Dispose does nothing. Errors while closing
        ' the root are swallowed above.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
