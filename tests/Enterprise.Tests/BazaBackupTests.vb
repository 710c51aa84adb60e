Imports System.IO
Imports Xunit

''' <summary>
''' BazaBackup.exe is run as the main program runs it: a process under Xvfb with one argument string
''' and MONO_IOMAP=all. The updater is a script that writes its arguments to a log.
''' </summary>
Public Class BazaBackupTests

    Private ReadOnly _Mapa As String = NovaMapa()
    Private ReadOnly _Updater As String = Path.Combine(_Mapa, "updater.sh")
    Private ReadOnly _Log As String = Path.Combine(_Mapa, "updater.log")

    Public Sub New()
        File.WriteAllText(_Updater, "#!/bin/sh" & vbLf & "echo ""$@"" >> " & _Log & vbLf)
        Process.Start("chmod", "+x " & _Updater).WaitForExit()
    End Sub

    Private Function Pokreni(ByVal argumenti As String, Optional ByVal home As String = Nothing) As Process
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BazaBackup.exe") & """ """ & argumenti & """") With {.UseShellExecute = False}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        If home IsNot Nothing Then info.EnvironmentVariables("HOME") = home
        Return Process.Start(info)
    End Function

    ''' <summary>
    ''' The window closes by itself once the work is done.
    ''' </summary>
    Private Sub Izvrsi(ByVal argumenti As String, Optional ByVal home As String = Nothing)
        Using p As Process = Pokreni(argumenti, home)
            Assert.True(p.WaitForExit(60000), "BazaBackup did not close: " & argumenti)
        End Using
    End Sub

    Private Function Updater() As String()
        If Not File.Exists(_Log) Then Return New String() {}
        Return File.ReadAllLines(_Log)
    End Function

    Private Shared Function Sadrzaj(ByVal mapa As String) As String()
        Return Directory.GetFiles(mapa, "*", SearchOption.AllDirectories).OrderBy(Function(f) f).Select(Function(f) f.Substring(mapa.Length) & "=" & Convert.ToBase64String(File.ReadAllBytes(f))).ToArray()
    End Function

    ''' <summary>
    ''' A data folder with a firm folder 1, a nested folder and the databases at the top.
    ''' </summary>
    Private Function NapraviPodatke(ByVal mapa As String) As String
        Directory.CreateDirectory(Path.Combine(mapa, "1", "Slike"))
        Directory.CreateDirectory(Path.Combine(mapa, "Predlosci"))
        File.WriteAllText(Path.Combine(mapa, "Baza.db"), "stara baza 0")
        File.WriteAllText(Path.Combine(mapa, "Jezici.sqlite"), "stari jezici")
        File.WriteAllText(Path.Combine(mapa, "postavke.xml"), "<x/>")
        File.WriteAllText(Path.Combine(mapa, "1", "Baza.db"), "baza 1")
        File.WriteAllBytes(Path.Combine(mapa, "1", "Slike", "logo.png"), Enumerable.Range(0, 5000).Select(Function(i) CByte(i Mod 251)).ToArray())
        File.WriteAllText(Path.Combine(mapa, "Predlosci", "racun.txt"), "račun")
        Return mapa
    End Function

    <Theory>
    <InlineData(".7z")>
    <InlineData(".zip")>
    Public Sub JednaDatoteka_SpremiPaVrati(ByVal nastavak As String)
        Dim izvor As String = Path.Combine(_Mapa, "Baza.db")
        Dim podatci As Byte() = Enumerable.Range(0, 300000).Select(Function(i) CByte((i * 7) Mod 256)).ToArray()
        File.WriteAllBytes(izvor, podatci)
        Dim arhiva As String = Path.Combine(_Mapa, "kopija", "Baza" & nastavak)

        Izvrsi("1*" & izvor & "*" & arhiva & "*3*0*" & _Updater)
        ' A .zip is GZip, any other ending LZMA, whose first byte is the properties byte.
        Assert.Equal(nastavak = ".zip", File.ReadAllBytes(arhiva).Take(2).SequenceEqual(New Byte() {&H1F, &H8B}))
        Assert.Empty(Updater())

        Dim vraceno As String = Path.Combine(_Mapa, "vraceno.db")
        Izvrsi("0*" & arhiva & "*" & vraceno & "*3*0*" & _Updater)
        Assert.Equal(podatci, File.ReadAllBytes(vraceno))
        Assert.Equal({"UPDATE*0*3"}, Updater())
    End Sub

    <Theory>
    <InlineData(".7z")>
    <InlineData(".zip")>
    Public Sub CijelaMapa_SpremiPaVrati(ByVal nastavak As String)
        Dim podatci As String = NapraviPodatke(Path.Combine(_Mapa, "podatci"))
        ' The main program works on copies of the firm's databases, which the backup takes.
        Dim radna As String = Path.Combine(_Mapa, "radna")
        Directory.CreateDirectory(radna)
        File.WriteAllText(Path.Combine(radna, "Baza.db"), "nova baza 0")
        File.WriteAllText(Path.Combine(radna, "Jezici.sqlite"), "novi jezici")
        Dim arhiva As String = Path.Combine(_Mapa, "DrabeRauriranje" & nastavak)

        Izvrsi("3*" & Path.Combine(radna, "Baza.db") & "*" & arhiva & "*0*0*" & _Updater & "*" & Path.Combine(_Mapa, "cache") & "*" & podatci)
        Assert.True(File.Exists(arhiva))

        Dim vraceno As String = Path.Combine(_Mapa, "vraceno")
        Directory.CreateDirectory(Path.Combine(vraceno, "1"))
        File.WriteAllText(Path.Combine(vraceno, "1", "samo_ovdje.txt"), "ostaje")
        Izvrsi("2*" & arhiva & "*" & Path.Combine(_Mapa, "x") & "*0*0*" & _Updater & "*" & vraceno)

        File.Copy(Path.Combine(radna, "Baza.db"), Path.Combine(podatci, "Baza.db"), True)
        File.Copy(Path.Combine(radna, "Jezici.sqlite"), Path.Combine(podatci, "Jezici.sqlite"), True)
        File.WriteAllText(Path.Combine(podatci, "1", "samo_ovdje.txt"), "ostaje")
        Assert.Equal(Sadrzaj(podatci), Sadrzaj(vraceno))
        Assert.Equal({"UPDATE*0*0", "UPDATE*0*1"}, Updater().OrderBy(Function(l) l))
    End Sub

    ''' <summary>
    ''' Runs radnja and closes the message box whose title matches naslov with Return.
    ''' </summary>
    Private Sub UzPoruku(ByVal naslov As String, ByVal radnja As Action)
        Dim trazi As Process = Process.Start(New ProcessStartInfo("xdotool", "search --sync --name " & naslov & " key Return") With {.UseShellExecute = False})
        radnja()
        Assert.True(trazi.WaitForExit(30000), "no message box")
    End Sub

    ''' <summary>
    ''' check.xml names another entry than the one the archive holds, or more entries than it holds.
    ''' </summary>
    <Theory>
    <InlineData("nesto_drugo.xml")>
    <InlineData("drugo.xml|postavke.xml")>
    Public Sub NeispravnaArhiva_PodatciOstaju(ByVal provjera As String)
        Dim podatci As String = NapraviPodatke(Path.Combine(_Mapa, "podatci"))
        Dim prije As String() = Sadrzaj(podatci)
        Dim arhiva As String = Path.Combine(_Mapa, "strana.zip")
        Dim zip As ZipStorer = ZipStorer.Create(arhiva, "dir")
        zip.AddFile(ZipStorer.Compression.Deflate, Path.Combine(podatci, "postavke.xml"), "postavke.xml", "file")
        zip.AddStream(ZipStorer.Compression.Store, "check.xml", New MemoryStream(Text.Encoding.UTF32.GetBytes(provjera)), Now, "provjera")
        zip.Close()

        ' The message box carries the program's name as its title.
        UzPoruku("^BazaBackup$", Sub() Izvrsi("2*" & arhiva & "*" & Path.Combine(_Mapa, "x") & "*0*0*" & _Updater & "*" & podatci))
        Assert.Equal(prije, Sadrzaj(podatci))
        Assert.Empty(Updater())
    End Sub

    ''' <summary>
    ''' A single-file archive that is not GZip, one LZMA archive cut short, and a whole-folder
    ''' archive that is not there: the error box (title Greška) is shown, the updater does not run
    ''' and the old file stays.
    ''' </summary>
    <Theory>
    <InlineData("0*{0}ostecena.zip*{0}Baza.db*3*0*")>
    <InlineData("0*{0}ostecena.7z*{0}Baza.db*3*0*")>
    <InlineData("2*{0}nema.7z*{0}x*0*0*")>
    Public Sub NeraspakiranaArhiva_GreskaBezUpdatera(ByVal argumenti As String)
        File.WriteAllBytes(Path.Combine(_Mapa, "ostecena.zip"), New Byte() {110, 105, 106, 101, 16, 0, 0, 0})
        Dim baza As String = Path.Combine(_Mapa, "Baza.db")
        Dim podatci As Byte() = New Byte(99999) {}
        Call New Random(1).NextBytes(podatci)
        File.WriteAllBytes(baza, podatci)
        LZMA.Kompresor.CompressFileLZMA(baza, Path.Combine(_Mapa, "cijela.7z"))
        File.WriteAllBytes(Path.Combine(_Mapa, "ostecena.7z"), File.ReadAllBytes(Path.Combine(_Mapa, "cijela.7z")).Take(50000).ToArray())

        UzPoruku("^Gre", Sub() Izvrsi(String.Format(argumenti, _Mapa & "/") & _Updater & "*" & NapraviPodatke(Path.Combine(_Mapa, "podatci"))))
        Assert.Empty(Updater())
        Assert.Equal(podatci, File.ReadAllBytes(baza))
    End Sub

    <Fact>
    Public Sub BazaUUporabi_ObnavljaSeIzArhive()
        ' Two small databases: the firm's Baza.db, which the main program holds open, and the one
        ' in the archive, with a view and a trigger.
        Dim baza As String = Path.Combine(_Mapa, "Baza.db")
        Dim izvor As String = Path.Combine(_Mapa, "izvor.db")
        Sql(izvor, "CREATE TABLE Artikli(Naziv TEXT); INSERT INTO Artikli VALUES('novi'); CREATE TABLE Log(Opis TEXT); CREATE VIEW Popis AS SELECT Naziv FROM Artikli; CREATE TRIGGER Biljezi AFTER INSERT ON Artikli BEGIN INSERT INTO Log VALUES(NEW.Naziv); END;")
        Sql(baza, "CREATE TABLE Artikli(Naziv TEXT); INSERT INTO Artikli VALUES('stari'); CREATE TABLE Stara(x); CREATE VIEW StariPopis AS SELECT x FROM Stara;")
        Dim arhiva As String = Path.Combine(_Mapa, "Baza.7z")
        Izvrsi("1*" & izvor & "*" & arhiva & "*2*0*" & _Updater)

        IzvrsiDokJeBazaOtvorena(baza, "0*" & arhiva & "*" & baza & "*2*0*" & _Updater)

        Assert.Equal("novi", Vrijednost(baza, "SELECT group_concat(Naziv) FROM Popis"))
        Assert.Equal("Artikli,Biljezi,Log,Popis", Vrijednost(baza, "SELECT group_concat(name) FROM (SELECT name FROM sqlite_master ORDER BY name)"))
        Sql(baza, "INSERT INTO Artikli VALUES('treci')")
        Assert.Equal("treci", Vrijednost(baza, "SELECT Opis FROM Log"))
        Assert.Equal({"UPDATE*0*2"}, Updater())
    End Sub

    ''' <summary>
    ''' On Windows the main program's open handle keeps Baza.db from being overwritten. Mono checks
    ''' sharing only within one process, so the test runs BazaBackup.exe in its own process, with
    ''' the same argument, while it holds the file open.
    ''' </summary>
    Private Sub IzvrsiDokJeBazaOtvorena(ByVal baza As String, ByVal argumenti As String)
        Using drzi As New FileStream(baza, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BazaBackup.exe")
            Dim postavke As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = exe & ".config"}
            AppDomain.CreateDomain("BazaBackup", Nothing, postavke).ExecuteAssembly(exe, {argumenti})
        End Using
    End Sub

    <Fact>
    Public Sub BazaUUporabi_ArhivaBezBazeNijeUspjeh()
        ' The archive holds a file that is not a database, so the rebuild fails and says so, and
        ' the updater does not run. (Mono empties a file that it refuses to open for sharing, so
        ' the old database itself is not compared.)
        Dim baza As String = Path.Combine(_Mapa, "Baza.db")
        Dim izvor As String = Path.Combine(_Mapa, "izvor.db")
        File.WriteAllText(izvor, "ovo nije baza")
        Sql(baza, "CREATE TABLE Artikli(Naziv TEXT); INSERT INTO Artikli VALUES('stari');")
        Dim arhiva As String = Path.Combine(_Mapa, "Baza.7z")
        Izvrsi("1*" & izvor & "*" & arhiva & "*2*0*" & _Updater)

        UzPoruku("^BazaBackup$", Sub() IzvrsiDokJeBazaOtvorena(baza, "0*" & arhiva & "*" & baza & "*2*0*" & _Updater))
        Assert.Empty(Updater())
    End Sub

    <Fact>
    Public Sub BezArgumenata_SpremaZadanuMapuNaRadnuPovrsinu()
        Dim home As String = Path.Combine(_Mapa, "home")
        Dim povrsina As String = Path.Combine(home, "Desktop")
        Directory.CreateDirectory(povrsina)
        Using zadana As New ZadanaMapa()
            ' Without the data folder no work starts, so the window stays open.
            Using p As Process = Pokreni("", home)
                Assert.False(p.WaitForExit(7000))
                p.Kill()
            End Using
            Assert.Empty(Directory.GetFiles(povrsina))

            NapraviPodatke(zadana.Put)
            Izvrsi("", home)
            Dim arhiva As String = Directory.GetFiles(povrsina, "DrabeRauriranje_*.7z").Single()
            Dim vraceno As String = Path.Combine(_Mapa, "vraceno")
            Izvrsi("2*" & arhiva & "*" & Path.Combine(_Mapa, "x") & "*0*0*" & _Updater & "*" & vraceno)
            Assert.Equal(Sadrzaj(zadana.Put), Sadrzaj(vraceno))
        End Using
    End Sub

End Class
