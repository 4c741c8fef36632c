' Stand-in for Active Directory (see Directory.vb): LDAP search filters (RFC 4515) as the directory
' evaluates them, with the objectCategory short form, the bitwise matching rules and ambiguous name
' resolution.
Imports System.Globalization
Imports System.Text

Namespace System.DirectoryServices

    Friend MustInherit Class LdapFilter

        Public MustOverride Function Matches(f As DirForest, o As DirObject) As Boolean

        Public Shared Function Parse(text As String) As LdapFilter
            If String.IsNullOrEmpty(text) Then text = "(objectClass=*)"
            text = text.Trim()
            If Not text.StartsWith("(") Then text = "(" & text & ")"
            Dim pos = 0
            Dim result = ParseOne(text, pos)
            If pos <> text.Length Then Throw InvalidFilter(text)
            Return result
        End Function

        Private Shared Function InvalidFilter(text As String) As ArgumentException
            Return New ArgumentException("The (" & text & ") search filter is invalid.")
        End Function

        Private Shared Function ParseOne(text As String, ByRef pos As Integer) As LdapFilter
            If pos >= text.Length OrElse text(pos) <> "("c Then Throw InvalidFilter(text)
            pos += 1
            Dim result As LdapFilter
            Select Case text(pos)
                Case "&"c, "|"c
                    Dim isAnd = text(pos) = "&"c
                    pos += 1
                    Dim parts As New List(Of LdapFilter)
                    While pos < text.Length AndAlso text(pos) = "("c
                        parts.Add(ParseOne(text, pos))
                    End While
                    result = New CompositeFilter With {.IsAnd = isAnd, .Parts = parts}
                Case "!"c
                    pos += 1
                    ' The directory also takes "(!attr=value)" without the inner parentheses.
                    result = New NotFilter With {.Inner = If(text(pos) = "("c, ParseOne(text, pos), ParseItem(text, pos))}
                Case Else
                    result = ParseItem(text, pos)
            End Select
            If pos >= text.Length OrElse text(pos) <> ")"c Then Throw InvalidFilter(text)
            pos += 1
            Return result
        End Function

        Private Shared Function ParseItem(text As String, ByRef pos As Integer) As LdapFilter
            Dim start = pos
            While pos < text.Length AndAlso text(pos) <> ")"c
                If text(pos) = "\"c Then pos += 1
                pos += 1
            End While
            Return ItemFilter.Create(text.Substring(start, pos - start))
        End Function
    End Class

    Friend NotInheritable Class CompositeFilter
        Inherits LdapFilter
        Public IsAnd As Boolean
        Public Parts As List(Of LdapFilter)

        Public Overrides Function Matches(f As DirForest, o As DirObject) As Boolean
            If IsAnd Then Return Parts.All(Function(p) p.Matches(f, o))
            Return Parts.Any(Function(p) p.Matches(f, o))
        End Function
    End Class

    Friend NotInheritable Class NotFilter
        Inherits LdapFilter
        Public Inner As LdapFilter

        Public Overrides Function Matches(f As DirForest, o As DirObject) As Boolean
            Return Not Inner.Matches(f, o)
        End Function
    End Class

    ''' <summary>One comparison: attr=value, attr=*, attr=a*b*c, attr&gt;=value, attr&lt;=value, attr~=value
    ''' or attr:rule:=value.</summary>
    Friend NotInheritable Class ItemFilter
        Inherits LdapFilter

        Private Attribute As String
        Private Op As String
        Private Rule As String
        Private RawValue As String
        Private Pieces As List(Of String)

        Public Shared Function Create(item As String) As ItemFilter
            Dim eq = item.IndexOf("="c)
            If eq <= 0 Then Throw New ArgumentException("The (" & item & ") search filter is invalid.")
            Dim f As New ItemFilter With {.Op = "=", .RawValue = item.Substring(eq + 1)}
            Dim left = item.Substring(0, eq)
            Select Case left(left.Length - 1)
                Case "~"c, ">"c, "<"c
                    f.Op = left(left.Length - 1) & "="
                    left = left.Substring(0, left.Length - 1)
                Case ":"c
                    Dim parts = left.TrimEnd(":"c).Split(":"c)
                    f.Op = ":="
                    left = parts(0)
                    f.Rule = parts(parts.Length - 1)
            End Select
            f.Attribute = left.Trim()
            If f.Op = "=" AndAlso f.RawValue = "*" Then
                f.Op = "*"
            ElseIf f.Op = "=" AndAlso HasWildcard(f.RawValue) Then
                f.Op = "sub"
                f.Pieces = SplitWildcards(f.RawValue).Select(Function(p) Encoding.UTF8.GetString(Unescape(p))).ToList()
            End If
            Return f
        End Function

        Private Shared Function HasWildcard(v As String) As Boolean
            For i = 0 To v.Length - 1
                If v(i) = "\"c Then
                    i += 2
                ElseIf v(i) = "*"c Then
                    Return True
                End If
            Next
            Return False
        End Function

        Private Shared Function SplitWildcards(v As String) As List(Of String)
            Dim parts As New List(Of String)
            Dim sb As New StringBuilder
            For i = 0 To v.Length - 1
                If v(i) = "*"c AndAlso (i = 0 OrElse v(i - 1) <> "\"c) Then
                    parts.Add(sb.ToString())
                    sb.Clear()
                Else
                    sb.Append(v(i))
                End If
            Next
            parts.Add(sb.ToString())
            Return parts
        End Function

        ''' <summary>Filter value escapes: "\2a", "\28" and binary "\01\02..." give their bytes.</summary>
        Private Shared Function Unescape(v As String) As Byte()
            Dim bytes As New List(Of Byte)
            Dim i = 0
            While i < v.Length
                Dim hex As Integer
                If v(i) = "\"c AndAlso i + 3 <= v.Length AndAlso Integer.TryParse(v.Substring(i + 1, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, hex) Then
                    bytes.Add(CByte(hex))
                    i += 3
                ElseIf v(i) = "\"c AndAlso i + 1 < v.Length Then
                    bytes.AddRange(Encoding.UTF8.GetBytes(v(i + 1).ToString()))
                    i += 2
                Else
                    bytes.AddRange(Encoding.UTF8.GetBytes(v(i).ToString()))
                    i += 1
                End If
            End While
            Return bytes.ToArray()
        End Function

        Private ReadOnly Property ValueBytes As Byte()
            Get
                Return Unescape(RawValue)
            End Get
        End Property

        Private ReadOnly Property ValueText As String
            Get
                Return Encoding.UTF8.GetString(ValueBytes)
            End Get
        End Property

        ''' <summary>The values an object has for the attribute, back links included.</summary>
        Private Shared Function ValuesOf(f As DirForest, o As DirObject, name As String) As List(Of Object)
            Dim vals As List(Of Object) = Nothing
            If o.Attrs.TryGetValue(name, vals) Then Return vals
            If f.BackLinks(o.Key).TryGetValue(name, vals) Then Return vals
            Return New List(Of Object)
        End Function

        Public Overrides Function Matches(f As DirForest, o As DirObject) As Boolean
            If Attribute.Equals("anr", StringComparison.OrdinalIgnoreCase) Then Return MatchesAnr(f, o)
            If Attribute.Equals("unicodePwd", StringComparison.OrdinalIgnoreCase) Then Return False
            Dim vals = ValuesOf(f, o, Attribute)
            If Op = "*" Then Return vals.Count > 0
            If Op = "=" AndAlso Attribute.Equals("objectCategory", StringComparison.OrdinalIgnoreCase) AndAlso Not RawValue.Contains("=") Then
                Return vals.Any(Function(v) DnText.Normalize(v.ToString()) = DnText.Normalize(CategoryOf(f, ValueText)))
            End If
            Return vals.Any(Function(v) MatchesValue(f, v))
        End Function

        ''' <summary>"person" or "msExchExchangeServer" stands for the class's default object category.</summary>
        Private Shared Function CategoryOf(f As DirForest, className As String) As String
            Dim c = f.ClassSchema(className)
            If c IsNot Nothing Then Return If(c.Text("defaultObjectCategory") <> "", c.Text("defaultObjectCategory"), c.Dn)
            Dim category = f.Objects.FirstOrDefault(Function(x) x.HasClass("classSchema") AndAlso DnText.RdnValue(DnText.Rdn(x.Dn)).Replace("-", "").Equals(className, StringComparison.OrdinalIgnoreCase))
            If category IsNot Nothing Then Return category.Dn
            Return "CN=" & className & "," & f.SchemaDn
        End Function

        Private Function MatchesValue(f As DirForest, v As Object) As Boolean
            If TypeOf v Is Byte() Then
                Dim wanted = ValueBytes
                If Attribute.Equals("objectSid", StringComparison.OrdinalIgnoreCase) AndAlso RawValue.StartsWith("S-", StringComparison.OrdinalIgnoreCase) Then wanted = DirectoryStore.SidBytes(RawValue)
                Dim have = CType(v, Byte())
                Select Case Op
                    Case "=" : Return have.SequenceEqual(wanted)
                    Case ">=" : Return Compare(have, wanted) >= 0
                    Case "<=" : Return Compare(have, wanted) <= 0
                    Case Else : Return False
                End Select
            End If
            If TypeOf v Is Integer OrElse TypeOf v Is Long Then
                Dim have = Convert.ToInt64(v, CultureInfo.InvariantCulture)
                Dim wanted As Long
                If Not Long.TryParse(ValueText, NumberStyles.Integer, CultureInfo.InvariantCulture, wanted) Then Return False
                Select Case Op
                    Case "=", "~=" : Return have = wanted
                    Case ">=" : Return have >= wanted
                    Case "<=" : Return have <= wanted
                    Case ":="
                        If Rule = "1.2.840.113556.1.4.803" Then Return (have And wanted) = wanted
                        If Rule = "1.2.840.113556.1.4.804" Then Return (have And wanted) <> 0
                        Return False
                    Case Else : Return False
                End Select
            End If
            If TypeOf v Is Boolean Then
                Return Op = "=" AndAlso CBool(v) = ValueText.Equals("TRUE", StringComparison.OrdinalIgnoreCase)
            End If
            If TypeOf v Is DateTime Then
                Dim wanted As DateTime
                Try
                    wanted = DirectoryStore.ParseTime(ValueText)
                Catch
                    Return False
                End Try
                Select Case Op
                    Case "=" : Return CDate(v) = wanted
                    Case ">=" : Return CDate(v) >= wanted
                    Case "<=" : Return CDate(v) <= wanted
                    Case Else : Return False
                End Select
            End If
            Dim text = v.ToString()
            If f.IsDnAttribute(Attribute) AndAlso (Op = "=" OrElse Op = "~=") Then Return DnText.Normalize(text) = DnText.Normalize(ValueText)
            Select Case Op
                Case "=", "~=" : Return String.Equals(text, ValueText, StringComparison.OrdinalIgnoreCase)
                Case ">=" : Return String.Compare(text, ValueText, StringComparison.OrdinalIgnoreCase) >= 0
                Case "<=" : Return String.Compare(text, ValueText, StringComparison.OrdinalIgnoreCase) <= 0
                Case "sub" : Return MatchesPieces(text)
                Case Else : Return False
            End Select
        End Function

        Private Shared Function Compare(a As Byte(), b As Byte()) As Integer
            For i = 0 To Math.Min(a.Length, b.Length) - 1
                If a(i) <> b(i) Then Return a(i).CompareTo(b(i))
            Next
            Return a.Length.CompareTo(b.Length)
        End Function

        ''' <summary>initial*any*final, without regard to case.</summary>
        Private Function MatchesPieces(text As String) As Boolean
            Dim t = text.ToLowerInvariant()
            Dim pos = 0
            For i = 0 To Pieces.Count - 1
                Dim piece = Pieces(i).ToLowerInvariant()
                If i = 0 Then
                    If Not t.StartsWith(piece, StringComparison.Ordinal) Then Return False
                    pos = piece.Length
                ElseIf i = Pieces.Count - 1 Then
                    Return t.Length - piece.Length >= pos AndAlso t.EndsWith(piece, StringComparison.Ordinal)
                Else
                    Dim at = t.IndexOf(piece, pos, StringComparison.Ordinal)
                    If at < 0 Then Return False
                    pos = at + piece.Length
                End If
            Next
            Return True
        End Function

        ''' <summary>Ambiguous name resolution: the value starts one of the naming attributes, or "first last"
        ''' starts givenName and sn.</summary>
        Private Function MatchesAnr(f As DirForest, o As DirObject) As Boolean
            Dim wanted = ValueText.Trim()
            If wanted = "" Then Return False
            For Each name In New String() {"displayName", "givenName", "sn", "sAMAccountName", "mailNickname", "name", "mail", "physicalDeliveryOfficeName"}
                If ValuesOf(f, o, name).Any(Function(v) v.ToString().StartsWith(wanted, StringComparison.OrdinalIgnoreCase)) Then Return True
            Next
            If ValuesOf(f, o, "proxyAddresses").Any(Function(v) v.ToString().Substring(v.ToString().IndexOf(":"c) + 1).StartsWith(wanted, StringComparison.OrdinalIgnoreCase)) Then Return True
            Dim space = wanted.IndexOf(" "c)
            If space > 0 Then
                Dim firstName = wanted.Substring(0, space)
                Dim lastName = wanted.Substring(space + 1).Trim()
                Return o.Text("givenName").StartsWith(firstName, StringComparison.OrdinalIgnoreCase) AndAlso o.Text("sn").StartsWith(lastName, StringComparison.OrdinalIgnoreCase)
            End If
            Return False
        End Function
    End Class

End Namespace
