' Stand-in for the outside "Encryption" helper library: the members 002 (FZ), 013 and 019 call,
' written from those calls. Symmetric encryption over the framework's providers.
Imports System.Security.Cryptography
Imports System.Text

Namespace Encryption

    ''' <summary>Bytes with text and Base64 views, as the callers pass keys, plain and cipher text.</summary>
    Public Class Data
        Private _bytes As Byte() = New Byte() {}

        Public Sub New()
        End Sub

        Public Sub New(ByVal text As String)
            _bytes = Encoding.UTF8.GetBytes(If(text, ""))
        End Sub

        Public Sub New(ByVal bytes As Byte())
            _bytes = If(bytes, New Byte() {})
        End Sub

        Friend Property Bytes As Byte()
            Get
                Return _bytes
            End Get
            Set(ByVal value As Byte())
                _bytes = If(value, New Byte() {})
            End Set
        End Property

        Public Property Base64 As String
            Get
                Return Convert.ToBase64String(_bytes)
            End Get
            Set(ByVal value As String)
                _bytes = Utils.FromBase64(value)
            End Set
        End Property

        Public Function ToBase64() As String
            Return Base64
        End Function

        Public Overrides Function ToString() As String
            Return Encoding.UTF8.GetString(_bytes)
        End Function
    End Class

    Public Class Utils
        Public Shared Function FromBase64(ByVal base64Encoded As String) As Byte()
            If String.IsNullOrEmpty(base64Encoded) Then Return New Byte() {}
            Return Convert.FromBase64String(base64Encoded)
        End Function
    End Class

    ''' <summary>Symmetric encryption with a key given as Data, fitted to the provider's key size.</summary>
    Public Class Symmetric
        Public Enum Provider
            DES
            Rijndael
        End Enum

        Private ReadOnly _algorithm As SymmetricAlgorithm

        Public Sub New(ByVal provider As Provider, Optional ByVal useDefaultInitializationVector As Boolean = True)
            Select Case provider
                Case Provider.DES : _algorithm = New DESCryptoServiceProvider()
                Case Else : _algorithm = New RijndaelManaged()
            End Select
            If useDefaultInitializationVector Then
                _algorithm.IV = FitBytes(Encoding.UTF8.GetBytes("%1Az=-@qT"), _algorithm.BlockSize \ 8)
            End If
        End Sub

        Public Function Encrypt(ByVal d As Data, ByVal key As Data) As Data
            Using t = _algorithm.CreateEncryptor(FitBytes(key.Bytes, _algorithm.KeySize \ 8), _algorithm.IV)
                Return New Data(t.TransformFinalBlock(d.Bytes, 0, d.Bytes.Length))
            End Using
        End Function

        Public Function Decrypt(ByVal encryptedData As Data, ByVal key As Data) As Data
            Using t = _algorithm.CreateDecryptor(FitBytes(key.Bytes, _algorithm.KeySize \ 8), _algorithm.IV)
                Return New Data(t.TransformFinalBlock(encryptedData.Bytes, 0, encryptedData.Bytes.Length))
            End Using
        End Function

        ' Repeats or cuts the given bytes to the length the algorithm needs.
        Private Shared Function FitBytes(ByVal source As Byte(), ByVal length As Integer) As Byte()
            Dim result(length - 1) As Byte
            If source.Length = 0 Then Return result
            For i As Integer = 0 To length - 1
                result(i) = source(i Mod source.Length)
            Next
            Return result
        End Function
    End Class

End Namespace
