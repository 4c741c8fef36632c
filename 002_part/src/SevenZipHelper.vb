Imports System.IO
Imports SharpCompress.Compressors.LZMA

Namespace Ellerix.CommonClasses.Compression

    ''' <summary>
    ''' LZMA compression of bytes and streams, over SharpCompress's LZMA coder. The output is the
    ''' plain .lzma layout: the 5 coder property bytes, the uncompressed length as an Int64, then
    ''' the compressed data.
    ''' </summary>
    Public Class SevenZipHelper

        Public Shared Function Compress(ByVal inputBytes As Byte()) As Byte()
            Return Compress(New MemoryStream(inputBytes)).ToArray
        End Function

        Public Shared Function Decompress(ByVal inputBytes As Byte()) As Byte()
            Return Decompress(New MemoryStream(inputBytes)).ToArray
        End Function

        ''' <summary>Compresses the stream from its current position to its end.</summary>
        Public Shared Function Compress(ByVal inStream As Stream) As MemoryStream
            Dim packed As New MemoryStream
            Dim properties As Byte()
            Dim size As Long
            Using lzma As New LzmaStream(LzmaEncoderProperties.Default, False, packed)
                properties = lzma.Properties
                Dim buffer(81919) As Byte
                Dim read As Integer = inStream.Read(buffer, 0, buffer.Length)
                While read > 0
                    lzma.Write(buffer, 0, read)
                    size += read
                    read = inStream.Read(buffer, 0, buffer.Length)
                End While
            End Using
            Dim packedBytes As Byte() = packed.ToArray
            Dim result As New MemoryStream
            result.Write(properties, 0, properties.Length)
            result.Write(BitConverter.GetBytes(size), 0, 8)
            result.Write(packedBytes, 0, packedBytes.Length)
            result.Position = 0
            Return result
        End Function

        ''' <summary>Decompresses the stream from its current position; the result is writable and at position 0.</summary>
        Public Shared Function Decompress(ByVal inStream As Stream) As MemoryStream
            Dim properties(4) As Byte
            Dim sizeBytes(7) As Byte
            If inStream.Read(properties, 0, 5) <> 5 OrElse inStream.Read(sizeBytes, 0, 8) <> 8 Then
                Throw New InvalidDataException("The data is too short to be LZMA compressed.")
            End If
            Dim size As Long = BitConverter.ToInt64(sizeBytes, 0)
            Dim result As New MemoryStream
            Using lzma As New LzmaStream(properties, inStream, -1, size)
                lzma.CopyTo(result)
            End Using
            result.Position = 0
            Return result
        End Function

    End Class

End Namespace
