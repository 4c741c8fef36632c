' Represents one RDN as the list of attribute components the parser returns, more than one for a
' multi-valued RDN. The hash is fixed at construction, Equals compares components position by
' position after a hash check, and ToString joins them with "+".
Imports System.Collections.Generic
Imports System.Text

Namespace Directory
Public Class Rdn
    Private hashCode As Integer


    Private _components As List(Of RdnComponent)
    Public ReadOnly Property Components() As List(Of RdnComponent)
        Get
            Return _components
        End Get
    End Property

    Public Sub New(ByVal inputString As String, ByVal parser As IDistinguishedNameParser)
        MyBase.New()
        Me._components = parser.ParseRdn(inputString)
        Me.GenerateHashCode()
    End Sub

    ''' <summary>
    ''' XOR makes the hash order-blind, so reordered components match here but then fail the
    ''' positional comparison in Equals.
    ''' </summary>
    Private Sub GenerateHashCode()
        Me.hashCode = 73771156
        For x As Integer = 0 To Me._components.Count - 1
            Me.hashCode = Me.hashCode Xor Me._components(x).GetHashCode()
        Next
    End Sub

    Public Overrides Function GetHashCode() As Integer
        Return Me.hashCode
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing OrElse Not Me.hashCode = obj.GetHashCode() Then
            Return False
        End If

        If (TypeOf obj Is Rdn) Then
            Dim rdn As Rdn = DirectCast(obj, Rdn)
            If (rdn.Components.Count = Me.Components.Count) Then
                For x As Integer = 0 To rdn._components.Count - 1
                    If Not rdn._components(x).Equals(Me._components(x)) Then
                        Return False
                    End If
                Next
                Return True
            Else
                Return False
            End If
        End If
        Return False
    End Function

    Public Overrides Function ToString() As String
        ' Uses the shared default flags, not those of any DistinguishedName holding this Rdn.
        Return ToString(DistinguishedName.DefaultEscapeChars)
    End Function

    Public Overloads Function ToString(ByVal escapeChars As DistinguishedName.EscapeCharacterStatus) As String
        Dim strBuf As New StringBuilder
        For Each rdnComp As RdnComponent In Me._components
            strBuf.Append(rdnComp.ToString(escapeChars))
            strBuf.Append("+")
        Next
        ' Removes the "+" appended after the last component; with no components the result is an
        ' empty string.
        If strBuf.Length > 0 Then
            strBuf.Length -= 1
        End If
        Return strBuf.ToString()
    End Function

    ''' <summary>
    ''' Two Nothing operands are equal and Nothing against an instance is not; otherwise Equals
    ''' decides.
    ''' </summary>
    Public Shared Operator =(ByVal rdn1 As Rdn, ByVal rdn2 As Rdn) As Boolean
        If Not Object.ReferenceEquals(rdn1, Nothing) Then
            Return rdn1.Equals(rdn2)
        End If
        Return Object.ReferenceEquals(Nothing, rdn2)
    End Operator

    Public Shared Operator <>(ByVal rdn1 As Rdn, ByVal rdn2 As Rdn) As Boolean
        Return Not (rdn1 = rdn2)
    End Operator

End Class

End Namespace
