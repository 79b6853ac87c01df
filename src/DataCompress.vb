Option Strict Off
Option Explicit On

Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Compresses the PDF streams written under /FlateDecode: a zlib stream (RFC 1950), that is a
''' 2-byte header, the deflate data and the Adler-32 of the input.
''' </summary>
Public Class DataCompress

    ''' <summary>
    ''' Replaces data with its compressed bytes and returns their count.
    ''' </summary>
    Public Function CompressBytes(ByRef data() As Byte, ByVal Unused As Object) As Integer
        Dim a As Long = 1, b As Long = 0
        Dim i As Integer
        Dim ms As New MemoryStream()

        For i = 0 To UBound(data)
            a = (a + data(i)) Mod 65521
            b = (b + a) Mod 65521
        Next
        ms.WriteByte(&H78) : ms.WriteByte(&H9C)
        Using ds As New DeflateStream(ms, CompressionMode.Compress, True)
            ds.Write(data, 0, data.Length)
        End Using
        ms.WriteByte(CByte(b >> 8)) : ms.WriteByte(CByte(b And 255))
        ms.WriteByte(CByte(a >> 8)) : ms.WriteByte(CByte(a And 255))
        data = ms.ToArray()
        Return data.Length
    End Function

End Class
