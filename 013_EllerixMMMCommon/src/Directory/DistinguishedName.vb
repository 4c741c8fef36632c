' Models an LDAP distinguished name as an ordered list of Rdn values, leftmost (most specific)
' first, parsed by a pluggable IDistinguishedNameParser. Parent, GetChild and ContainsChild work
' on that list by dropping leading entries, prepending entries or matching trailing entries. Each
' instance carries escape flags that ToString passes down to every Rdn. A hash is fixed in every
' constructor and lets Equals reject a mismatch before comparing entries in order.
Imports System.Collections.Generic
Imports System.Text

Namespace Directory

Public Class DistinguishedName
    Private hashCode As Integer

    ''' <summary>
    ''' Bit flags, so classes can be combined; the default below is 1 Or 2 = 3, which leaves
    ''' multibyte characters unescaped.
    ''' </summary>
    <Flags()> _
    Public Enum EscapeCharacterStatus
        None = 0
        ControlCharacters = 1
        SpecialCharacters = 2
        MultibyteCharacters = 4
    End Enum

    Private charsToEscape As EscapeCharacterStatus

    Private relativeDnLst As List(Of Rdn)

    Private _parser As IDistinguishedNameParser
    Public Property Parser() As IDistinguishedNameParser
        Get
            Return _parser
        End Get
        Set(ByVal value As IDistinguishedNameParser)
            _parser = value
        End Set
    End Property


    Private Shared _defaultParser As IDistinguishedNameParser


    Friend Shared _defaultEscapeChars As EscapeCharacterStatus = EscapeCharacterStatus.ControlCharacters Or EscapeCharacterStatus.SpecialCharacters
    Public Shared Property DefaultEscapeChars() As EscapeCharacterStatus
        Get
            Return _defaultEscapeChars
        End Get
        Set(ByVal value As EscapeCharacterStatus)
            _defaultEscapeChars = value
        End Set
    End Property

	''' <summary>
	''' Drops the first (leftmost) RDN and keeps the rest in order, so a three-RDN name yields its
	''' last two. A one-RDN name yields an empty name, and only an empty name yields Nothing.
	''' </summary>
	Public ReadOnly Property Parent() As Object
		Get
			If Me.relativeDnLst.Count > 0 Then
				Dim dnLst As New List(Of Rdn)
				For x As Integer = 1 To Me.relativeDnLst.Count - 1
					dnLst.Add(Me.relativeDnLst(x))
				Next
				Return New DistinguishedName(dnLst, Me.charsToEscape)
			Else
				Return Nothing
			End If
		End Get
	End Property

    Shared Sub New()
        _defaultParser = New Rfc2253Parser()
    End Sub

    Public Sub New(ByVal input As String)
        Me.New(input, _defaultParser, _defaultEscapeChars)
    End Sub

    Public Sub New(ByVal input As String, ByVal parser As IDistinguishedNameParser)
        Me.New(input, parser, _defaultEscapeChars)
    End Sub


    Public Sub New(ByVal input As String, ByVal parser As IDistinguishedNameParser, ByVal escapeChars As EscapeCharacterStatus)
        MyBase.New()
        Me._parser = parser
        Me.charsToEscape = escapeChars
        Me.relativeDnLst = Me._parser.ParseDn(input)
        ' The hash is computed once from the list, so later changes to the list or to its Rdn
        ' objects do not show up in GetHashCode.
        Me.GenerateHashCode()
    End Sub

    Friend Sub New(ByVal components As List(Of Rdn), ByVal escapeChars As EscapeCharacterStatus)
        MyBase.New()
        Me.relativeDnLst = components
        Me.charsToEscape = escapeChars
        Me.GenerateHashCode()
    End Sub

    ''' <summary>
    ''' XOR ignores order, so names with the same RDNs in a different order share a hash; Equals
    ''' still compares position by position.
    ''' </summary>
    Private Sub GenerateHashCode()
        Me.hashCode = 118633558
        For Each rdn As Rdn In Me.relativeDnLst
            Me.hashCode = Me.hashCode Xor rdn.GetHashCode()
        Next
    End Sub

    ''' <summary>
    ''' The relative name is parsed with the default parser and escape flags, and its RDNs go in
    ''' front: child "CN=a" under "DC=x,DC=y" gives "CN=a,DC=x,DC=y", with this instance's escape
    ''' flags.
    ''' </summary>
    Public Function GetChild(ByVal relDn As String) As DistinguishedName
        Dim pDn As New DistinguishedName(relDn)
        Dim rdnLst As New List(Of Rdn)()
        rdnLst.AddRange(pDn.relativeDnLst)
        rdnLst.AddRange(Me.relativeDnLst)
        Return New DistinguishedName(rdnLst, Me.charsToEscape)
    End Function

    ''' <summary>
    ''' True only for a strictly longer name whose trailing RDNs equal all of this name's, at any
    ''' depth. With 2 and 3 RDNs, i is 1, so child entries 1 and 2 are compared with entries 0 and
    ''' 1; equal lengths return False.
    ''' </summary>
    Public Function ContainsChild(ByVal chDn As DistinguishedName) As Boolean
        If chDn.relativeDnLst.Count > Me.relativeDnLst.Count Then
            Dim i As Integer = chDn.relativeDnLst.Count - Me.relativeDnLst.Count
            For x As Integer = 0 To Me.relativeDnLst.Count - 1
                If chDn.relativeDnLst(x + i) <> Me.relativeDnLst(x) Then
                    Return False
                End If
            Next
            Return True
        Else
            Return False
        End If
    End Function

    Public Overloads Function ToString(ByVal escapeCharClasses As EscapeCharacterStatus)
        Dim sb As New StringBuilder()
        For i As Integer = 0 To Me.relativeDnLst.Count - 1
            sb = sb.Append(Me.relativeDnLst(i).ToString(escapeCharClasses))
            If i <> Me.relativeDnLst.Count - 1 Then
                sb = sb.Append(",")
            End If
        Next
        Return sb.ToString()
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Me.hashCode
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Different hashes prove inequality cheaply; a match still needs the type and entry checks
        ' below.
        If obj Is Nothing OrElse Not Me.GetHashCode() = obj.GetHashCode() Then
            Return False
        End If

        If TypeOf obj Is DistinguishedName Then
            Dim dn As DistinguishedName = DirectCast(obj, DistinguishedName)

            If Not Me.relativeDnLst.Count = dn.relativeDnLst.Count Then
                Return False
            End If
            For i As Integer = 0 To Me.relativeDnLst.Count - 1
                If Not Me.relativeDnLst(i).Equals(dn.relativeDnLst(i)) Then
                    Return False
                End If
            Next
            Return True
        End If

        Return False
    End Function


    Public Overrides Function ToString() As String
        Return ToString(Me.charsToEscape)
    End Function


    Public Shared Operator =(ByVal dn1 As DistinguishedName, ByVal dn2 As DistinguishedName) As Boolean
        If Not Object.ReferenceEquals(dn1, Nothing) Then
            If Not Object.ReferenceEquals(dn2, Nothing) Then
                Return dn1.Equals(dn2)
            End If
            Return False
        End If
        Return False

    End Operator

    Public Shared Operator <>(ByVal dn1 As DistinguishedName, ByVal dn2 As DistinguishedName) As Boolean
        Return Not (dn1 = dn2)
    End Operator


End Class
End Namespace
