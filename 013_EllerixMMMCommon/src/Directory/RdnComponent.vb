Imports System.Text

Namespace Directory
''' <summary>
''' One type=value pair of an RDN. Types and values compare without regard to case, as the
''' directory compares names.
''' </summary>
Public Class RdnComponent
    Private _type As String
    Private _value As String
    Private _valueType As RdnValueType

    Public Sub New(ByVal type As String, ByVal value As String, ByVal valueType As RdnValueType)
        Me._type = type
        Me._value = value
        Me._valueType = valueType
    End Sub

    Public Overrides Function GetHashCode() As Integer
        Return Me._type.ToUpperInvariant().GetHashCode() Xor Me._value.ToUpperInvariant().GetHashCode()
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As RdnComponent = TryCast(obj, RdnComponent)
        Return other IsNot Nothing AndAlso other._valueType = Me._valueType AndAlso _
            String.Equals(other._type, Me._type, StringComparison.OrdinalIgnoreCase) AndAlso _
            String.Equals(other._value, Me._value, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Overrides Function ToString() As String
        Return ToString(DistinguishedName.DefaultEscapeChars)
    End Function

    ''' <summary>
    ''' Writes type=value, escaping the value as RFC 2253 asks for the chosen classes: special
    ''' characters and leading or trailing spaces with a backslash, control and multibyte
    ''' characters as \XX per UTF-8 byte. Hex-encoded values are written as they are.
    ''' </summary>
    Public Overloads Function ToString(ByVal escapeChars As DistinguishedName.EscapeCharacterStatus) As String
        If Me._valueType = RdnValueType.HexEncoded Then Return Me._type & "=" & Me._value
        Dim sb As New StringBuilder(Me._type & "=")
        For i As Integer = 0 To Me._value.Length - 1
            Dim ch As Char = Me._value.Chars(i)
            If (escapeChars And DistinguishedName.EscapeCharacterStatus.SpecialCharacters) <> 0 AndAlso _
                (Rfc2253Parser.IsSpecialChar(ch) OrElse (ch = " "c AndAlso (i = 0 OrElse i = Me._value.Length - 1))) Then
                sb.Append("\"c).Append(ch)
            ElseIf ((escapeChars And DistinguishedName.EscapeCharacterStatus.ControlCharacters) <> 0 AndAlso Char.IsControl(ch)) OrElse _
                ((escapeChars And DistinguishedName.EscapeCharacterStatus.MultibyteCharacters) <> 0 AndAlso AscW(ch) > 127) Then
                For Each b As Byte In Encoding.UTF8.GetBytes(Me._value.Substring(i, If(Char.IsHighSurrogate(ch), 2, 1)))
                    sb.Append("\"c).Append(b.ToString("X2"))
                Next
                If Char.IsHighSurrogate(ch) Then i += 1
            Else
                sb.Append(ch)
            End If
        Next
        Return sb.ToString()
    End Function
End Class
End Namespace
