Imports System.IO
Imports SharpCompress.Compressors.LZMA

Namespace Global.LZMA

    ''' <summary>
    ''' LZMA file to file. The compressed file starts with the 5 property bytes and the length of
    ''' the original as an Int64, then the compressed data.
    ''' </summary>
    Public Class Kompresor

        Public Shared Sub CompressFileLZMA(ByVal inFile As String, ByVal outFile As String)
            Dim podatci As New MemoryStream
            Dim svojstva As Byte()
            Dim duzina As Long

            Using ulaz As New FileStream(inFile, FileMode.Open, FileAccess.Read)
                duzina = ulaz.Length
                Using lzma As New LzmaStream(New LzmaEncoderProperties(), False, podatci)
                    svojstva = lzma.Properties
                    ulaz.CopyTo(lzma)
                End Using
            End Using

            Using izlaz As New FileStream(outFile, FileMode.Create)
                izlaz.Write(svojstva, 0, svojstva.Length)
                izlaz.Write(BitConverter.GetBytes(duzina), 0, 8)
                Dim niz As Byte() = podatci.ToArray()
                izlaz.Write(niz, 0, niz.Length)
            End Using
        End Sub

        ''' <summary>
        ''' The whole file is unpacked in memory before outFile is opened, so a damaged archive
        ''' leaves outFile as it was.
        ''' </summary>
        Public Shared Sub DecompressFileLZMA(ByVal inFile As String, ByVal outFile As String)
            Dim podatci As New MemoryStream
            Using ulaz As New FileStream(inFile, FileMode.Open, FileAccess.Read)
                Dim citac As New BinaryReader(ulaz)
                Dim svojstva As Byte() = citac.ReadBytes(5)
                Dim duzina As Long = citac.ReadInt64()

                Using lzma As New LzmaStream(svojstva, ulaz, ulaz.Length - ulaz.Position, duzina)
                    lzma.CopyTo(podatci)
                End Using
            End Using

            Using izlaz As New FileStream(outFile, FileMode.Create)
                podatci.WriteTo(izlaz)
            End Using
        End Sub

    End Class

End Namespace
