' Parses distinguished names and relative distinguished names written in the RFC 2253 string form.
' ParseDn only splits the input at unescaped commas or semicolons outside double quotes, then
' hands each raw piece, together with this parser, to the Rdn constructor. ParseRdn is a character
' state machine that reads an attribute type, an '=' and a value for each '+'-joined pair. It
' builds the current token as UTF-8 bytes in one reused stream and fills three parallel lists that
' are zipped into RdnComponent objects at the end. The shared helpers classify ASCII letters,
' digits, hex digits and the RFC 2253 special characters, and malformed input ends in an
' ArgumentException that carries the input.
Imports System
Imports System.Text
Imports System.Collections.Generic
Imports System.IO

Namespace Directory
    ''' <summary>
    ''' Has no fields; each parse creates its own buffers and lists, so no state carries over from
    ''' one call to the next.
    ''' </summary>
    Public Class Rfc2253Parser
        Implements IDistinguishedNameParser

        ''' <summary>
        ''' States of ParseDn's splitter: outside quotes a comma or semicolon ends a piece, while
        ''' inside quotes they are copied as ordinary characters.
        ''' </summary>
        Public Enum ParsingDnState
            LookingForSeparator

            ''' <summary>
            ''' Entered at an opening double quote and left at the next quote that is not escaped.
            ''' </summary>
            InQuotedString
        End Enum

        ''' <summary>
        ''' States of ParseRdn's loop; each state reads from the current index and picks the next
        ''' state, and the parse is accepted only if the loop ends in one of the three value states.
        ''' </summary>
        Public Enum ParsingRdnState
            ''' <summary>
            ''' Skips spaces and chooses between the name path and the OID path by the first
            ''' character, without consuming that character.
            ''' </summary>
            DetermineAttributeType

            ''' <summary>
            ''' Also reached after an 'OID.' or 'oid.' prefix, which is skipped before this state
            ''' runs.
            ''' </summary>
            GetTypeByOid

            GetTypeByName

            ''' <summary>
            ''' Picks the value form by its first non-space character: a quote, a '#', or anything
            ''' else.
            ''' </summary>
            DetermineValueType

            GetQuotedValue

            GetUnquotedValue

            GetHexValue
        End Enum

#Region "IDistinguishedNameParser Members"

        ''' <summary>
        ''' Returns one RdnComponent per '+'-joined attribute=value pair, in input order; for
        ''' example 'cn=Ann+sn=Lee' yields (cn, Ann) and (sn, Lee), both StringEncoded. An empty
        ''' string never enters the loop and is rejected by the end-state check.
        ''' </summary>
        Public Function ParseRdn(ByVal input As String) As System.Collections.Generic.List(Of RdnComponent) Implements IDistinguishedNameParser.ParseRdn
            Dim state As ParsingRdnState = ParsingRdnState.DetermineAttributeType
            ' Holds the UTF-8 bytes of the token being read; it is emptied with SetLength(0) each
            ' time a token is stored, so the next token starts clean.
            Dim data As New System.IO.MemoryStream()
            ' types, values and valueTypes grow in step, one entry per component, and are read by
            ' the same index when the result is built.
            Dim types As New List(Of String)
            Dim values As New List(Of String)
            Dim valueTypes As New List(Of RdnValueType)
            ' Every state advances index itself; running past the end inside Chars raises
            ' IndexOutOfRangeException, which most states turn into an ArgumentException.
            Dim index As Integer = 0
            While index < input.Length
                Select Case state
                    Case ParsingRdnState.DetermineAttributeType
                        Try
                            ' Input made only of spaces runs off the end here and is reported as
                            ' invalid.
                            While input.Chars(index) = " "c
                                index += 1
                            End While
                        Catch indexException As System.IndexOutOfRangeException
                            Throw New System.ArgumentException("Invalid Argument while parsing Rdn. Blank spaces.", input)
                        End Try

                        If IsAlaphabetic(input.Chars(index)) Then
                            Dim typeString As String = input.Substring(index)
                            ' The prefix test is case-sensitive, so 'Oid.' takes the name path and
                            ' is rejected when the period is reached.
                            If typeString.StartsWith("OID.") Or typeString.StartsWith("oid.") Then
                                index += 4
                                state = ParsingRdnState.GetTypeByOid
                            Else
                                state = ParsingRdnState.GetTypeByName
                            End If
                        ElseIf IsDigit(input.Chars(index)) Then
                            ' index is not advanced, so GetTypeByOid reads this digit again as the
                            ' OID's first character.
                            state = ParsingRdnState.GetTypeByOid
                        Else
                            Throw New System.ArgumentException("Invalid Argumetn while parsing Rdn. Invalid character in the attribute name", input)
                        End If

                    Case ParsingRdnState.GetTypeByName
                        Try
                            If IsAlaphabetic(input.Chars(index)) Then
                                WriteUtf8Bytes(data, input.Chars(index))
                                index += 1
                            Else
                                Throw New System.ArgumentException("Invalid Attribute Name. Name must start with a letter", input)
                            End If

                            ' The bound stops one short of the last character; a name that runs to
                            ' the end of input therefore fails the '=' test below.
                            While index < (input.Length - 1) AndAlso (IsAlaphabetic(input.Chars(index)) Or IsDigit(input.Chars(index)) Or (input.Chars(index) = "-"c))
                                WriteUtf8Bytes(data, input.Chars(index))
                                index += 1
                            End While

                            While input.Chars(index) = " "c
                                index += 1
                            End While

                            ' Spaces between the name and '=' are allowed, so 'cn =x' gives the
                            ' type 'cn'.
                            If input.Chars(index) = "="c Then
                                index += 1
                                types.Add(System.Text.Encoding.UTF8.GetString(data.ToArray()))
                                data.SetLength(0)
                                ' An '=' at the very end, as in 'cn=', is rejected here; 'cn= '
                                ' gets past this check and yields an empty value.
                                If index >= input.Length Then
                                    Throw New System.ArgumentException("Invalid Argumetn while parsing Rdn. Value of the Rdn cannot be empty", input)
                                Else
                                    state = ParsingRdnState.DetermineValueType
                                End If
                            Else
                                Throw New System.ArgumentException("Invalid Argument while parsing Rdn. unterminated attribute name", input)
                            End If
                        Catch indexException As System.IndexOutOfRangeException
                            Throw New System.ArgumentException("Invalid Argument while parsing Rdn. Unterminated attribute name", input)
                        End Try

                    Case ParsingRdnState.GetTypeByOid
                        Try
                            If IsDigit(input.Chars(index)) Then
                                WriteUtf8Bytes(data, input.Chars(index))
                                index += 1
                            Else
                                Throw New System.ArgumentException("Invalid Attribute OID: OID must start with a digit.", input)
                            End If

                            ' Digits and periods are collected freely; the shape of the OID is
                            ' checked only after the '=' is found.
                            While IsDigit(input.Chars(index)) Or (input.Chars(index) = "."c)
                                WriteUtf8Bytes(data, input.Chars(index))
                                index += 1
                            End While

                            While input.Chars(index) = " "c
                                index += 1
                            End While

                            If input.Chars(index) = "="c Then
                                index += 1
                                Dim attrType As String = System.Text.Encoding.UTF8.GetString(data.ToArray())

                                ' Shape checks: '2.5.' and '2..5' fail, and a component longer
                                ' than one digit may not start with 0, so '2.05' fails while '0.9'
                                ' passes.
                                If attrType.EndsWith(".") Then
                                    Throw New System.ArgumentException("Invalid Attirubte OID: OID cannot end on the peirod.", input)
                                End If

                                If attrType.IndexOf("..") > -1 Then
                                    Throw New System.ArgumentException("Invalid Attribute OID: OID cannot have two periods in a row.", input)
                                End If

                                Dim oidComponents() As String = attrType.Split("."c)
                                For Each oid As String In oidComponents
                                    If oid.Length > 1 And oid.Chars(0) = "0"c Then
                                        Throw New System.ArgumentException("Invalid Attribute while parsing Rdn. OIDs cannot have leading zero.", input)
                                    End If
                                Next

                                types.Add(attrType)
                                data.SetLength(0)
                                state = ParsingRdnState.DetermineValueType
                            Else
                                Throw New System.ArgumentException("Invalid Attribute while parsing Rdn. Unterminated attribute OID", input)
                            End If
                        Catch indexException As System.IndexOutOfRangeException
                            Throw New System.ArgumentException("Invalid Attribute while parsing Rdn. Unterminated attribute OID", input)
                        End Try

                    Case ParsingRdnState.DetermineValueType
                        Try
                            While input.Chars(index) = " "c
                                index += 1
                            End While

                            If input.Chars(index) = """"c Then
                                state = ParsingRdnState.GetQuotedValue
                            ElseIf input.Chars(index) = "#"c Then
                                state = ParsingRdnState.GetHexValue
                            Else
                                state = ParsingRdnState.GetUnquotedValue
                            End If
                        Catch indexException As System.IndexOutOfRangeException
                            ' Only spaces follow the '=': an empty StringEncoded value is recorded
                            ' and a value state is set so the final check accepts it; index is
                            ' already at the end, so the loop exits.
                            state = ParsingRdnState.GetUnquotedValue
                            values.Add("")
                            valueTypes.Add(RdnValueType.StringEncoded)
                        End Try

                    ' The stored value is the literal text of '#' plus the hex digit pairs, not
                    ' the decoded bytes.
                    Case ParsingRdnState.GetHexValue
                        If input.Chars(index) = "#"c Then
                            WriteUtf8Bytes(data, input.Chars(index))
                            index += 1
                        Else
                            Throw New System.ArgumentException("Invalid attribute value while parsing Rdn. Hex encoded string must start with the # sign.", input)
                        End If

                        ' Hex digits are consumed in pairs; with an odd count such as '#123',
                        ' '#12' is read, the leftover '3' is neither a space nor '+', and the
                        ' value is rejected.
                        While index < (input.Length - 1) AndAlso _
                            IsHexDigit(input.Chars(index)) AndAlso _
                            IsHexDigit(input.Chars(index + 1))
                            WriteUtf8Bytes(data, input.Chars(index))
                            WriteUtf8Bytes(data, input.Chars(index + 1))
                            index += 2
                        End While

                        While index < input.Length AndAlso input.Chars(index) = " "c
                            index += 1
                        End While

                        If index >= input.Length Then
                            values.Add(System.Text.Encoding.UTF8.GetString(data.ToArray()))
                            data.SetLength(0)
                            valueTypes.Add(RdnValueType.HexEncoded)
                        ElseIf input.Chars(index) = "+"c Then
                            index += 1
                            values.Add(System.Text.Encoding.UTF8.GetString(data.ToArray()))
                            data.SetLength(0)
                            state = ParsingRdnState.DetermineAttributeType
                            valueTypes.Add(RdnValueType.HexEncoded)
                        Else
                            Throw New System.ArgumentException(My.Resources.Excptn_InvalidEscapeSequence, input)
                        End If

                    Case ParsingRdnState.GetQuotedValue
                        If input.Chars(index) = """"c Then
                            index += 1
                        Else
                            Throw New System.ArgumentException("Invalid type value while parsing Rdn. Quoted value must start with a quote.", input)
                        End If

                        Try
                            ' Ends at the first unescaped quote; an escaped quote is consumed by
                            ' the escape branch and stays in the value.
                            While Not (input.Chars(index) = """"c)
                                If input.Chars(index) = "\" Then    ' handle escaped characters
                                    Try
                                        index += 1
                                        ' A backslash followed by a hex digit takes two characters
                                        ' as one byte, so '\41' stores byte 0x41, which decodes as
                                        ' 'A'; several such pairs in a row can form one multi-byte
                                        ' UTF-8 character.
                                        If IsHexDigit(input.Chars(index)) Then
                                            data.WriteByte(System.Convert.ToByte(input.Substring(index, 2), 16))
                                            index += 2
                                        ElseIf IsSpecialChar(input.Chars(index)) Or (input.Chars(index) = " "c) Then
                                            WriteUtf8Bytes(data, input.Chars(index))
                                            index += 1
                                        Else
                                            Throw New System.ArgumentException("Invalid Rdn. Escape sequence \" & input.Chars(index) & " is invalid.", input)
                                        End If
                                    Catch indexException As System.IndexOutOfRangeException
                                        Throw New System.ArgumentException(My.Resources.Excptn_InvalidEscapeSequence, input)
                                    End Try

                                Else
                                    WriteUtf8Bytes(data, input.Chars(index))
                                    index += 1
                                End If
                            End While
                        Catch indexException As System.IndexOutOfRangeException
                            ' Reaching the end before the closing quote means the value is
                            ' unterminated.
                            Throw New System.ArgumentException("Invalid Rdn. Unterminated quoted value", input)
                        End Try

                        ' Steps over the closing quote; only spaces and then either the end of
                        ' input or '+' may follow.
                        index += 1
                        While index < input.Length AndAlso input.Chars(index) = " "c
                            index += 1
                        End While

                        If index >= input.Length Then
                            values.Add(System.Text.Encoding.UTF8.GetString(data.ToArray()))
                            data.SetLength(0)
                            valueTypes.Add(RdnValueType.StringEncoded)
                        ElseIf input.Chars(index) = "+"c Then
                            index += 1
                            values.Add(System.Text.Encoding.UTF8.GetString(data.ToArray()))
                            data.SetLength(0)
                            valueTypes.Add(RdnValueType.StringEncoded)
                            state = ParsingRdnState.DetermineAttributeType
                        Else
                            Throw New System.ArgumentException(My.Resources.Excptn_InvalidEscapeSequence, input)
                        End If

                    Case ParsingRdnState.GetUnquotedValue
                        Try
                            ' A leading '\ ' or '\#' lets the value begin with a space or '#',
                            ' which DetermineValueType would otherwise skip or treat as the start
                            ' of a hex value.
                            If input.Chars(index) = "\" AndAlso (input.Chars(index + 1) = " "c Or input.Chars(index + 1) = "#"c) Then
                                WriteUtf8Bytes(data, input.Chars(index + 1))
                                index += 2
                            End If
                        Catch indexException As System.IndexOutOfRangeException
                            Throw New System.ArgumentException(My.Resources.Excptn_InvalidEscapeSequence, input)
                        End Try

                        ' Counts the run of unescaped spaces at the end of the data so far; any
                        ' other character resets the count.
                        Dim trailingSpaces As Integer = 0
                        While index < input.Length AndAlso Not (input.Chars(index) = "+"c)
                            If input.Chars(index) = " " Then
                                trailingSpaces += 1
                                WriteUtf8Bytes(data, input.Chars(index))
                                index += 1
                            Else
                                trailingSpaces = 0

                                ' handle escaped characters
                                If input.Chars(index) = "\" Then
                                    ' An escaped space comes through this branch and resets the
                                    ' count, so 'a\ ' keeps its final space.
                                    Try
                                        index += 1
                                        If IsHexDigit(input.Chars(index)) Then
                                            data.WriteByte(System.Convert.ToByte(input.Substring(index, 2), 16))
                                            index += 2
                                        ElseIf IsSpecialChar(input.Chars(index)) Or (input.Chars(index) = " "c) Then
                                            WriteUtf8Bytes(data, input.Chars(index))
                                            index += 1
                                        Else
                                            Throw New System.ArgumentException(String.Format(My.Resources.Excptn_InvalidEscapeSequence2, input.Chars(index)), input)
                                        End If
                                    Catch indexException As System.IndexOutOfRangeException
                                    End Try

                                Else
                                    ' Unescaped special characters are rejected, as in 'a,b' or
                                    ' 'a#b'; '+' never reaches this point because it ends the
                                    ' loop.
                                    If IsSpecialChar(input.Chars(index)) Then
                                        Throw New System.ArgumentException(String.Format(My.Resources.Excptn_UnquotedSpecialChar, input.Chars(index)), input)
                                    End If

                                    WriteUtf8Bytes(data, input.Chars(index))
                                    index += 1
                                End If
                            End If
                        End While

                        ' Drops the unescaped trailing spaces, so 'a b  ' becomes 'a b'; the
                        ' character count works as a byte count because a space is one UTF-8 byte.
                        data.SetLength(data.Length - trailingSpaces)
                        ' The loop above stops only at the end of input or at a '+'.
                        If index < input.Length Then
                            If input.Chars(index) = "+"c Then
                                index += 1
                                values.Add(System.Text.Encoding.UTF8.GetString(data.ToArray()))
                                data.SetLength(0)
                                valueTypes.Add(RdnValueType.StringEncoded)
                                state = ParsingRdnState.DetermineAttributeType
                            Else
                                Throw New System.ArgumentException(My.Resources.Excptn_InvalidTrailingChars, input)
                            End If
                        Else
                            values.Add(System.Text.Encoding.UTF8.GetString(data.ToArray()))
                            data.SetLength(0)
                            valueTypes.Add(RdnValueType.StringEncoded)
                        End If
                End Select
            End While

            ' Parsing must end in a value state; empty input, a trailing '+' and an OID with
            ' nothing after its '=' all end elsewhere and are rejected.
            If Not (state = ParsingRdnState.GetHexValue Or state = ParsingRdnState.GetQuotedValue Or _
                state = ParsingRdnState.GetUnquotedValue) Then
                Throw New System.ArgumentException("Invalid Parser state after parsing an Rdn.", input)
            End If

            Dim result As List(Of RdnComponent) = New List(Of RdnComponent)
            ' On a clean finish every stored type has a matching value and value type, so one
            ' index serves all three lists.
            For i As Integer = 0 To types.Count - 1
                result.Add(New RdnComponent(types.Item(i), values.Item(i), valueTypes.Item(i)))
            Next
            Return result

        End Function

        ''' <summary>
        ''' Splits a DN into RDN strings and wraps each one in an Rdn built with this parser.
        ''' Backslash escapes and quotes are copied into the piece unchanged, so 'cn=a\,b;ou="x,y"'
        ''' splits into 'cn=a\,b' and 'ou="x,y"'.
        ''' </summary>
        Public Function ParseDn(ByVal input As String) As System.Collections.Generic.List(Of Ellerix.MMMCommon.Directory.Rdn) Implements IDistinguishedNameParser.ParseDn
            Dim result As List(Of Rdn) = New List(Of Rdn)

            Dim state As ParsingDnState = ParsingDnState.LookingForSeparator
            Dim componentBuffer As StringBuilder = New StringBuilder
            Dim rdnStrings As List(Of String) = New List(Of String)

            If (input Is Nothing) Then
                Throw New ArgumentException("Invalid input. Make sure it's not null.")
            End If

            ' An empty DN is valid and gives an empty list without creating any Rdn.
            If (input.Length = 0) Then
                result = New List(Of Rdn)
                Return result
            End If

            For i As Integer = 0 To input.Length - 1
                Select Case state
                    Case ParsingDnState.LookingForSeparator
                        ' Spaces around separators are not trimmed and stay in the piece, as in '
                        ' ou=x'.
                        If (input.Chars(i) = ","c) Or (input.Chars(i) = ";"c) Then
                            rdnStrings.Add(componentBuffer.ToString())
                            componentBuffer.Length = 0
                        Else
                            componentBuffer.Append(input.Chars(i))
                            If (input.Chars(i) = "\"c) Then   ' skip the escaped char
                                Try
                                    ' The loop variable is advanced by hand so that the escaped
                                    ' character is copied without being tested as a separator or
                                    ' quote; a backslash as the last character reads past the end
                                    ' and is rejected.
                                    i += 1
                                    componentBuffer.Append(input.Chars(i))
                                Catch ex As IndexOutOfRangeException
                                    Throw New ArgumentException(My.Resources.Excptn_InvalidEscapeCharAtEnd, input)
                                End Try
                            ElseIf (input.Chars(i) = """"c) Then
                                state = ParsingDnState.InQuotedString
                            End If
                        End If

                    Case ParsingDnState.InQuotedString
                        componentBuffer.Append(input.Chars(i))
                        ' Inside quotes an escaped quote is copied here and does not close the
                        ' quoted state.
                        If (input.Chars(i) = "\"c) Then   ' skip the escaped char
                            Try
                                i += 1
                                componentBuffer.Append(input.Chars(i))
                            Catch ex As IndexOutOfRangeException
                                Throw New ArgumentException(My.Resources.Excptn_InvalidEscapeCharAtEnd, input)
                            End Try
                        ElseIf (input.Chars(i) = """"c) Then
                            state = ParsingDnState.LookingForSeparator
                        End If
                End Select
            Next

            ' The last piece is always added, so a trailing separator gives an empty final piece:
            ' 'cn=a,' yields 'cn=a' and an empty string.
            rdnStrings.Add(componentBuffer.ToString())

            If (state = ParsingDnState.InQuotedString) Then
                Throw New ArgumentException(String.Format("Invalid Dn: {0}", My.Resources.Excptn_UnterminatedQuotedString), input)
            End If

            For Each rdnString As String In rdnStrings
                ' Pieces go to the Rdn constructor unchanged and in input order, each together
                ' with this parser.
                result.Add(New Rdn(rdnString, Me))
            Next

            Return result
        End Function

#End Region

        ''' <summary>
        ''' Accepts ASCII letters only, so an accented letter cannot begin or appear in an attribute
        ''' name.
        ''' </summary>
        Public Shared Function IsAlaphabetic(ByVal ch As Char) As Boolean
            Return ((ch >= "A"c) And (ch <= "Z"c)) Or ((ch >= "a"c) And (ch <= "z"c))
        End Function

        ''' <summary>
        ''' Accepts only ASCII 0 to 9, so other Unicode digits do not count.
        ''' </summary>
        Public Shared Function IsDigit(ByVal ch As Char)
            Return ((ch >= "0"c) And (ch <= "9"c))
        End Function

        ''' <summary>
        ''' Accepts both cases, which Convert.ToByte with base 16 also accepts.
        ''' </summary>
        Public Shared Function IsHexDigit(ByVal ch As Char) As Boolean
            Return IsDigit(ch) Or ((ch >= "A"c) And (ch <= "F"c)) Or ((ch >= "a"c) And (ch <= "f"c))
        End Function

        ''' <summary>
        ''' These are the characters that must be escaped or quoted inside an RFC 2253 value.
        ''' </summary>
        Public Shared Function IsSpecialChar(ByVal ch As Char) As Boolean
            Return (ch = ","c) Or (ch = "="c) Or (ch = "+"c) Or (ch = "<"c) Or (ch = ">"c) Or _
                   (ch = "#"c) Or (ch = ";"c) Or (ch = "\"c) Or (ch = """"c)
        End Function

        ''' <summary>
        ''' Encodes one character to UTF-8 and appends the bytes, so a non-ASCII character such as
        ''' 'é' adds two bytes to the token buffer.
        ''' </summary>
        Private Sub WriteUtf8Bytes(ByVal data As System.IO.Stream, ByVal ch As Char)
            Dim buffer() As Byte = System.Text.Encoding.UTF8.GetBytes(New Char() {ch})
            data.Write(buffer, 0, buffer.Length)
        End Sub
    End Class
End Namespace
