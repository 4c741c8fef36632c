' MapiEntryID holds a binary entry identifier laid out as a 4-byte usage-flags integer, a 16-byte
' provider GUID, a version byte, a flag byte and any trailing bytes, and the Bytes property both
' builds and parses that layout. Hex strings are turned into bytes and then go through the
' byte-array conversion. That conversion picks MailboxEntryIDv3 or MailboxEntryID by scanning for
' a 4-byte token and then a 16-byte GUID pattern, and otherwise returns a plain MapiEntryID.
' ToString gives separator-free hex, and the conversion to MAPI33.ENTRYID passes that text on.
Imports System.Runtime.InteropServices

Namespace Ellerix.CommonClasses.Exchange

Public Class MapiEntryID

    Public Property UsageFlags As Integer

    Public Property ProviderGuid As Guid

    Public Property Version As Byte

    Public Property Flag As Byte


    Public Property AdditionalData As Byte()

    ''' <summary>
    ''' The getter writes the fields in the same order and widths the setter reads them, so a 22+n
    ''' byte array round-trips through the setter unchanged.
    ''' </summary>
    Public Overridable Property Bytes As Byte()
        Get
            Dim result As New List(Of Byte)
            result.AddRange(BitConverter.GetBytes(Me.UsageFlags))
            result.AddRange(Me.ProviderGuid.ToByteArray())
            result.Add(Me.Version)
            result.Add(Me.Flag)
            If Me.AdditionalData IsNot Nothing Then
                result.AddRange(Me.AdditionalData)
            End If
            Return result.ToArray()
        End Get
        Set(value As Byte())
            If value.Length < 22 Then
                Throw New Exception("Cannot cast to EntryID.  The length of the bytes are '" & value.Length & "' and are less than 22.")
            End If
            Me.UsageFlags = BitConverter.ToInt32(value, 0)
            ' The empty GUID only supplies a 16-byte buffer, and the Guid constructor reads bytes
            ' in the order ToByteArray writes them.
            Dim guidBytes As Byte() = Guid.Empty.ToByteArray()
            Buffer.BlockCopy(value, 4, guidBytes, 0, 16)
            Me.ProviderGuid = New Guid(guidBytes)
            Me.Version = value(20)
            Me.Flag = value(21)
            ' With exactly 22 bytes, AdditionalData is cleared to Nothing. With 30
            ' bytes, it becomes the last 8 bytes.
            If value.Length > 22 Then
                ' ReDim takes an upper bound, so a 30-byte input gives a bound of 7 and 8
                ' elements.
                ReDim Me.AdditionalData(value.Length - 22 - 1)
                Buffer.BlockCopy(value, 22, Me.AdditionalData, 0, value.Length - 22)
            Else
                Me.AdditionalData = Nothing
            End If
        End Set

    End Property

    Public Sub New()

    End Sub

    Public Sub New(bytes As Byte())
        ' Routing through the Bytes setter applies the same 22-byte minimum and parsing.
        Me.Bytes = bytes
    End Sub

    Public Shared Widening Operator CType(value As String) As MapiEntryID
        ' Each byte needs two hex characters, so "0A1B" becomes the bytes &H0A and &H1B.
        If value.Length Mod 2 <> 0 Then
            Throw New Exception("Cannot cast string '" & value & "' to EntryID.  Length must be divisible by 2.  Length of string is: " & value.Length)
        End If
        ' The pattern passes only if every character is a hex digit. An empty string fails here.
        If Not System.Text.RegularExpressions.Regex.IsMatch(value, "^[0-9a-f]+\z", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            Throw New Exception("Cannot cast string '" & value & "' to EntryID.  Characters exist outside of hexidecimal range.")
        End If
        Dim v As New List(Of Byte)
        For i As Integer = 0 To value.Length - 1 Step 2
            v.Add(Byte.Parse(value(i) & value(i + 1), Globalization.NumberStyles.HexNumber))
        Next
        ' Converting the byte array calls the Byte() operator, so string input gets the same
        ' subclass selection.
        Return CType(v.ToArray(), MapiEntryID)
    End Operator

    Public Shared Widening Operator CType(value As Byte()) As MapiEntryID
        If value.Length < 22 Then
            Throw New Exception("Cannot cast to EntryID.  The length of the bytes are '" & value.Length & "' and are less than 22.")
        End If
        ' The token is searched for at every offset, header included, and it is checked before the
        ' GUID pattern, so it wins when both occur.
        Dim mftoken As Byte() = BitConverter.GetBytes(MailboxEntryIDv3.V3MagicToken)
        For i As Integer = 0 To value.Length - 1
            If value(i) = mftoken(0) Then
                If i + 1 < value.Length AndAlso value(i + 1) = mftoken(1) Then
                    If i + 2 < value.Length AndAlso value(i + 2) = mftoken(2) Then
                        If i + 3 < value.Length AndAlso value(i + 3) = mftoken(3) Then
                            Return New MailboxEntryIDv3(value)
                        End If
                    End If
                End If
            End If
        Next
        ' &H38 is the first byte of mondom as ToByteArray lays it out. Each &H38 with
        ' more than 16 bytes after it is compared; a mismatch there moves on to the next
        ' &H38.
        Dim mondom As Byte() = New Guid("10BBA138-E505-1A10-A1BB-08002B2A56C2").ToByteArray()
        For i As Integer = 0 To value.Length - 1
            If value(i) = &H38 AndAlso i + 16 < value.Length Then
                For j As Integer = 0 To 15
                    If value(i + j) <> mondom(j) Then
                        Exit For
                    End If
                    ' Reaching j = 15 without leaving the loop means all 16 bytes matched.
                    If j = 15 Then
                        Return New MailboxEntryID(value)
                    End If
                Next
            End If
        Next
        Return New MapiEntryID(value)
    End Operator

    Public Shared Widening Operator CType(value As MapiEntryID) As MAPI33.ENTRYID
        Return MAPI33.ENTRYID.Create(value.ToString())
    End Operator

    Public Overrides Function ToString() As String
        ' BitConverter.ToString yields "0A-1B", so dropping the dashes gives "0A1B", which the
        ' String conversion accepts again.
        Return BitConverter.ToString(Me.Bytes).Replace("-", "")
    End Function

End Class

End Namespace
