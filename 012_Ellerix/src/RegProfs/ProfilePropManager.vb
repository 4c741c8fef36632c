Imports Microsoft.Win32

Namespace RegProfs
Public Class ProfilePropManager
    Public Sub New(ByVal profileKey As RegistryKey, ByVal sectionName As Guid, Optional ByVal CreateIfNotExist As Boolean = False)
        Me.New(profileKey, sectionName.ToString("n"), CreateIfNotExist)
    End Sub
    Private _rk As Microsoft.Win32.RegistryKey
    Private _section As String
    Public ReadOnly Property PropKey() As Microsoft.Win32.RegistryKey
        Get
            Return _rk
        End Get
    End Property
    Public Sub New(ByVal profileKey As RegistryKey, ByVal sectionName As String, Optional ByVal CreateIfNotExist As Boolean = False)
        ' If the subkey is missing and not created, _rk and _section stay Nothing.
        For Each sName As String In profileKey.GetSubKeyNames
            If sName.Equals(sectionName, StringComparison.OrdinalIgnoreCase) Then
                ' Opened writable so the section's properties can be set and deleted.
                _rk = profileKey.OpenSubKey(sectionName, True)
                _section = sectionName
                Exit For
            End If
        Next
        If _rk Is Nothing Then
            If CreateIfNotExist Then
                _rk = profileKey.CreateSubKey(sectionName, RegistryKeyPermissionCheck.ReadWriteSubTree)
                _section = sectionName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gets the <see cref="Prop"/> object for the specified Tag Number.
    ''' </summary>
    ''' <param name="id">The Tag Number to use for recall of the property.</param>
    ''' <returns>A Profile Prop Object</returns>
    Default Public ReadOnly Property Prop(ByVal id As PropID) As Prop
        Get
            Return New Prop(_rk, id)
        End Get
    End Property
    ''' <summary>
    ''' Retrieves a list of the properties currently defined in this Profile Section, filtered by the given property types.
    ''' </summary>
    ''' <param name="PropType">The property types to include.</param>
    ''' <returns>An array of <see cref="PropID"/> values</returns>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")> _
    Public ReadOnly Property PropList(ByVal ParamArray PropType As PropID.PropType()) As PropID()
        Get
            If _rk Is Nothing Then Return New PropID() {}
            ' Sorted by the name text, not by numeric tag value.
            Dim ToRet As Generic.SortedList(Of String, PropID) = New Generic.SortedList(Of String, PropID)
            ' The name cache is refreshed only when more than 500 ms have passed since the last
            ' refresh, so values added in between may stay hidden for up to that long.
            If DateTime.Now.Subtract(lastCheckNames).TotalMilliseconds > 500 Then
                propNames.Clear()
                propNames.AddRange(_rk.GetValueNames)
                lastCheckNames = DateTime.Now
            End If
            For Each PropN As String In propNames
                ' Stripping a leading "S" makes "S3001" and "3001" the same key, and
                ' SortedList.Add then throws ArgumentException on the duplicate.
                If PropN.StartsWith("S") OrElse PropN.StartsWith("s") Then
                    PropN = PropN.Substring(1)
                End If
                ToRet.Add(PropN, CType(PropN, PropID))
            Next
            Dim RetList As Generic.List(Of PropID) = New List(Of PropID)
            ' Results are grouped in the order the types are passed in, and sorted by name within
            ' each group. A type passed twice yields its properties twice, and no types yields an
            ' empty array.
            For Each PT As PropID.PropType In PropType
                For Each de As Generic.KeyValuePair(Of String, PropID) In ToRet
                    If de.Value.Type = PT Then RetList.Add(de.Value)
                Next
            Next
            Return RetList.ToArray()
        End Get
    End Property
    ''' <summary>
    ''' Retrieves a list of all the properties currently defined in this Profile (and/or may be written to).
    ''' </summary>
    ''' <returns>An array of <see cref="PropID"/> values</returns>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")> _
    Public ReadOnly Property PropList() As PropID()
        Get
            If _rk Is Nothing Then Return New PropID() {}
            Dim ToRet As Generic.SortedList(Of String, PropID) = New Generic.SortedList(Of String, PropID)
            If DateTime.Now.Subtract(lastCheckNames).TotalMilliseconds > 500 Then
                propNames.Clear()
                propNames.AddRange(_rk.GetValueNames)
                lastCheckNames = DateTime.Now
            End If
            For Each PropN As String In propNames
                If PropN.StartsWith("S") OrElse PropN.StartsWith("s") Then
                    PropN = PropN.Substring(1)
                End If
                ToRet.Add(PropN, CType(PropN, PropID))
            Next
            Return New List(Of PropID)(ToRet.Values).ToArray() 'Sorted. :)
        End Get
    End Property
    Private propNames As Generic.List(Of String) = New Generic.List(Of String)
    Private lastCheckNames As DateTime
    ''' <summary>
    ''' Deletes all Properties from the Profile Section. 
    ''' </summary>
    ''' <returns>The number of successful deletions</returns>
    Public Function DeleteAllProps() As Integer
        Dim del As Integer = 0
        ' This uses the cached name list, which may be up to a stale window old. Only properties
        ' that still exist and delete successfully are counted.
        For Each p As PropID In PropList()
            Dim o As Prop = Prop(p)
            If o.Exists Then
                If o.Delete Then del += 1
            End If
        Next
        Return del
    End Function
End Class
End Namespace
