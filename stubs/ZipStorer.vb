' Stand-in for ZipStorer, the small outside zip library that FormaBackup uses and that no registry
' serves here. It holds only the members FormaBackup calls and writes and reads real zip files:
' stored and deflated entries, each with its own comment, listed in the order they were added.
Imports System.IO
Imports System.IO.Compression
Imports System.Text

Public Class ZipStorer

    Public Enum Compression As UShort
        Store = 0
        Deflate = 8
    End Enum

    ''' <summary>
    ''' Here the entry is a class, and all fields but FilenameInZip and Comment are Friend; in the
    ''' library it is a structure with public fields, so code outside this assembly can't read an
    ''' entry's sizes, times, CRC or offset from this stub.
    ''' </summary>
    Public Class ZipFileEntry
        Public FilenameInZip As String
        Public Comment As String
        Friend Method As Compression
        Friend FileSize As UInteger
        Friend CompressedSize As UInteger
        Friend Crc32 As UInteger
        Friend ModifyTime As Date
        Friend HeaderOffset As UInteger
        Friend Utf8 As Boolean
    End Class

    ''' <summary>
    ''' Names and comments are written as UTF-8 when set, else in code page 437.
    ''' </summary>
    Public EncodeUTF8 As Boolean

    Private _Tok As Stream
    Private _Komentar As String = String.Empty
    Private _Pristup As FileAccess
    Private ReadOnly _Stavke As New List(Of ZipFileEntry)

    Private Shared ReadOnly CrcTablica As UInteger() = NapraviCrcTablicu()
    Private Shared ReadOnly Cp437 As Encoding = Encoding.GetEncoding(437)

    Public Shared Function Create(ByVal _filename As String, ByVal _comment As String) As ZipStorer
        Dim zip As New ZipStorer
        zip._Komentar = If(_comment, String.Empty)
        zip._Pristup = FileAccess.Write
        zip._Tok = New FileStream(_filename, FileMode.Create, FileAccess.ReadWrite)
        Return zip
    End Function

    Public Shared Function Open(ByVal _filename As String, ByVal _access As FileAccess) As ZipStorer
        Dim zip As New ZipStorer
        zip._Pristup = _access
        zip._Tok = New FileStream(_filename, FileMode.Open, If(_access = FileAccess.Read, FileAccess.Read, FileAccess.ReadWrite))
        zip.CitajSredisnjiDirektorij()
        Return zip
    End Function

    Public Sub AddFile(ByVal _method As Compression, ByVal _pathname As String, ByVal _filenameInZip As String, ByVal _comment As String)
        Using izvor As New FileStream(_pathname, FileMode.Open, FileAccess.Read)
            AddStream(_method, _filenameInZip, izvor, File.GetLastWriteTime(_pathname), _comment)
        End Using
    End Sub

    Public Sub AddStream(ByVal _method As Compression, ByVal _filenameInZip As String, ByVal _source As Stream, ByVal _modTime As Date, ByVal _comment As String)
        If _Pristup = FileAccess.Read Then Throw New InvalidOperationException("Writing is not allowed")

        Dim sirovo As New MemoryStream
        _source.CopyTo(sirovo)
        Dim podatci As Byte() = sirovo.ToArray()
        Dim zapisano As Byte() = podatci
        If _method = Compression.Deflate Then
            Dim sazeto As New MemoryStream
            Using deflate As New DeflateStream(sazeto, CompressionMode.Compress, True)
                deflate.Write(podatci, 0, podatci.Length)
            End Using
            zapisano = sazeto.ToArray()
        End If

        Dim stavka As New ZipFileEntry With {
            .Method = _method, .FilenameInZip = _filenameInZip.Replace("\", "/"), .Comment = If(_comment, String.Empty),
            .FileSize = CUInt(podatci.Length), .CompressedSize = CUInt(zapisano.Length), .Crc32 = Crc(podatci),
            .ModifyTime = _modTime, .HeaderOffset = CUInt(_Tok.Position), .Utf8 = EncodeUTF8}

        Dim pisac As New BinaryWriter(_Tok)
        Dim ime As Byte() = Kodiranje(stavka.Utf8).GetBytes(stavka.FilenameInZip)
        pisac.Write(&H4034B50UI)
        PisiZajednickiDio(pisac, stavka, ime.Length)
        pisac.Write(CUShort(0))
        pisac.Write(ime)
        pisac.Write(zapisano)
        pisac.Flush()
        _Stavke.Add(stavka)
    End Sub

    ''' <summary>
    ''' For a zip being written, the central directory and the end record go out before the file
    ''' closes.
    ''' </summary>
    Public Sub Close()
        If _Tok Is Nothing Then Exit Sub
        If _Pristup <> FileAccess.Read Then
            Dim pisac As New BinaryWriter(_Tok)
            Dim pocetak As Long = _Tok.Position
            For Each stavka In _Stavke
                Dim ime As Byte() = Kodiranje(stavka.Utf8).GetBytes(stavka.FilenameInZip)
                Dim komentar As Byte() = Kodiranje(stavka.Utf8).GetBytes(stavka.Comment)
                pisac.Write(&H2014B50UI)
                pisac.Write(CUShort(20))
                PisiZajednickiDio(pisac, stavka, ime.Length)
                pisac.Write(CUShort(0))
                pisac.Write(CUShort(komentar.Length))
                pisac.Write(CUShort(0))
                pisac.Write(CUShort(0))
                pisac.Write(0UI)
                pisac.Write(stavka.HeaderOffset)
                pisac.Write(ime)
                pisac.Write(komentar)
            Next
            Dim kraj As Long = _Tok.Position
            Dim komentarZipa As Byte() = Kodiranje(EncodeUTF8).GetBytes(_Komentar)
            pisac.Write(&H6054B50UI)
            pisac.Write(CUShort(0))
            pisac.Write(CUShort(0))
            pisac.Write(CUShort(_Stavke.Count))
            pisac.Write(CUShort(_Stavke.Count))
            pisac.Write(CUInt(kraj - pocetak))
            pisac.Write(CUInt(pocetak))
            pisac.Write(CUShort(komentarZipa.Length))
            pisac.Write(komentarZipa)
            pisac.Flush()
        End If
        _Tok.Close()
        _Tok = Nothing
    End Sub

    Public Function ReadCentralDir() As List(Of ZipFileEntry)
        Return New List(Of ZipFileEntry)(_Stavke)
    End Function

    Public Function ExtractFile(ByVal _zfe As ZipFileEntry, ByVal _filename As String) As Boolean
        Using izlaz As New FileStream(_filename, FileMode.Create, FileAccess.Write)
            ExtractFile(_zfe, izlaz)
        End Using
        File.SetLastWriteTime(_filename, _zfe.ModifyTime)
        Return True
    End Function

    Public Function ExtractFile(ByVal _zfe As ZipFileEntry, ByVal _stream As Stream) As Boolean
        Dim citac As New BinaryReader(_Tok)
        _Tok.Position = _zfe.HeaderOffset
        If citac.ReadUInt32() <> &H4034B50UI Then Throw New InvalidDataException("Bad local header")
        _Tok.Position = _zfe.HeaderOffset + 26
        Dim duzinaImena As Integer = citac.ReadUInt16()
        Dim duzinaDodatka As Integer = citac.ReadUInt16()
        _Tok.Position += duzinaImena + duzinaDodatka

        Dim zapisano As Byte() = citac.ReadBytes(CInt(_zfe.CompressedSize))
        Dim podatci As Byte() = zapisano
        If _zfe.Method = Compression.Deflate Then
            Dim raspakirano As New MemoryStream
            Using deflate As New DeflateStream(New MemoryStream(zapisano), CompressionMode.Decompress)
                deflate.CopyTo(raspakirano)
            End Using
            podatci = raspakirano.ToArray()
        End If
        If Crc(podatci) <> _zfe.Crc32 Then Throw New InvalidDataException("CRC error: " & _zfe.FilenameInZip)
        _stream.Write(podatci, 0, podatci.Length)
        Return True
    End Function

    Private Sub CitajSredisnjiDirektorij()
        Dim citac As New BinaryReader(_Tok)
        Dim pozicija As Long = _Tok.Length - 22
        Do
            If pozicija < 0 Then Throw New InvalidDataException("Not a zip file")
            _Tok.Position = pozicija
            If citac.ReadUInt32() = &H6054B50UI Then Exit Do
            pozicija -= 1
        Loop
        _Tok.Position = pozicija + 10
        Dim broj As Integer = citac.ReadUInt16()
        citac.ReadUInt32()
        _Tok.Position = citac.ReadUInt32()

        For i As Integer = 1 To broj
            If citac.ReadUInt32() <> &H2014B50UI Then Throw New InvalidDataException("Bad central directory")
            citac.ReadUInt16()
            citac.ReadUInt16()
            Dim zastavice As UShort = citac.ReadUInt16()
            Dim stavka As New ZipFileEntry With {.Utf8 = (zastavice And &H800US) <> 0}
            stavka.Method = CType(citac.ReadUInt16(), Compression)
            stavka.ModifyTime = IzDosVremena(citac.ReadUInt32())
            stavka.Crc32 = citac.ReadUInt32()
            stavka.CompressedSize = citac.ReadUInt32()
            stavka.FileSize = citac.ReadUInt32()
            Dim duzinaImena As Integer = citac.ReadUInt16()
            Dim duzinaDodatka As Integer = citac.ReadUInt16()
            Dim duzinaKomentara As Integer = citac.ReadUInt16()
            citac.ReadBytes(8)
            stavka.HeaderOffset = citac.ReadUInt32()
            stavka.FilenameInZip = Kodiranje(stavka.Utf8).GetString(citac.ReadBytes(duzinaImena))
            citac.ReadBytes(duzinaDodatka)
            stavka.Comment = Kodiranje(stavka.Utf8).GetString(citac.ReadBytes(duzinaKomentara))
            _Stavke.Add(stavka)
        Next
    End Sub

    ' From "version needed" to the extra field length; the local header and the central
    ' directory share this part.
    Private Shared Sub PisiZajednickiDio(ByVal pisac As BinaryWriter, ByVal stavka As ZipFileEntry, ByVal duzinaImena As Integer)
        pisac.Write(CUShort(20))
        pisac.Write(If(stavka.Utf8, &H800US, 0US))
        pisac.Write(CUShort(stavka.Method))
        pisac.Write(UDosVrijeme(stavka.ModifyTime))
        pisac.Write(stavka.Crc32)
        pisac.Write(stavka.CompressedSize)
        pisac.Write(stavka.FileSize)
        pisac.Write(CUShort(duzinaImena))
    End Sub

    Private Shared Function Kodiranje(ByVal utf8 As Boolean) As Encoding
        Return If(utf8, Encoding.UTF8, Cp437)
    End Function

    Private Shared Function UDosVrijeme(ByVal vrijeme As Date) As UInteger
        If vrijeme.Year < 1980 Then vrijeme = New Date(1980, 1, 1)
        Return CUInt((vrijeme.Second \ 2) Or (vrijeme.Minute << 5) Or (vrijeme.Hour << 11) Or (vrijeme.Day << 16) Or (vrijeme.Month << 21) Or ((vrijeme.Year - 1980) << 25))
    End Function

    Private Shared Function IzDosVremena(ByVal dos As UInteger) As Date
        Try
            Return New Date(CInt(dos >> 25) + 1980, CInt((dos >> 21) And 15UI), CInt((dos >> 16) And 31UI), CInt((dos >> 11) And 31UI), CInt((dos >> 5) And 63UI), CInt(dos And 31UI) * 2)
        Catch ex As ArgumentOutOfRangeException
            Return New Date(1980, 1, 1)
        End Try
    End Function

    Private Shared Function NapraviCrcTablicu() As UInteger()
        Dim tablica(255) As UInteger
        For n As UInteger = 0 To 255
            Dim c As UInteger = n
            For k As Integer = 0 To 7
                c = If((c And 1UI) <> 0, &HEDB88320UI Xor (c >> 1), c >> 1)
            Next
            tablica(CInt(n)) = c
        Next
        Return tablica
    End Function

    Private Shared Function Crc(ByVal podatci As Byte()) As UInteger
        Dim c As UInteger = &HFFFFFFFFUI
        For Each b As Byte In podatci
            c = CrcTablica(CInt((c Xor b) And &HFFUI)) Xor (c >> 8)
        Next
        Return c Xor &HFFFFFFFFUI
    End Function

End Class
