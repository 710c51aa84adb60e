Imports System.IO
Imports Tipovi
Imports Xunit

''' <summary>
''' These tests check the options classes against fresh SQLite files. They save through one
''' instance, then load through a new one to see what persisted.
''' </summary>
Public Class TipoviTests

    ''' <summary>
    ''' Each test instance gets its own temporary folder.
    ''' </summary>
    Private ReadOnly _Podatci As String = NovaMapa()

    Public Sub New()
        ' Both databases are built from the schema files in the output folder, so every test
        ' starts with empty tables.
        Sql(Path.Combine(_Podatci, "Jezici.sqlite"), Shema("Jezici.sql"))
        Sql(Path.Combine(_Podatci, "Baza.db"), Shema("Baza.sql"))
    End Sub

    Private Function NoveLokalne() As OpcijeLokalno
        ' Each call gives a new instance over the same folder, which is how the tests check what a
        ' later start would read.
        Return New OpcijeLokalno(_Podatci, False, AppDomain.CurrentDomain.BaseDirectory)
    End Function

    Private Function Atribut(ByVal xml As String, ByVal ime As String) As String
        Dim dok As New Xml.XmlDocument
        dok.LoadXml(xml)
        ' The value is read from the first child of the root element, where the stored options
        ' keep their attributes.
        Return dok.DocumentElement.FirstChild.Attributes(ime).Value
    End Function

    <Fact>
    Public Sub Lokalno_SpremaUBazuIUcitavaNaPocetku()
        Dim opcije As OpcijeLokalno = NoveLokalne()
        opcije.PIme = "Blagajna 1"
        ' Values below the allowed range are replaced on set: an interval of 3 reads back as 5,
        ' and a width of 0 reads back as 40.
        opcije.MrezaAutoOsvjezavanjeInterval = 3
        opcije.IspisPosSirinaSlova = 0
        Assert.Equal(5, opcije.MrezaAutoOsvjezavanjeInterval)
        Assert.Equal(40, opcije.IspisPosSirinaSlova)
        Assert.True(opcije.SpremiSettings())
        opcije.IspisPosSirinaSlova = 32
        opcije.BACK = False
        opcije.ProvjeraZaNadogranje = 0
        ' This second save updates the row made by the first.
        Assert.True(opcije.SpremiSettings())
        ' The first save inserts, the second updates the same row.
        Assert.Equal(1L, Vrijednost(Path.Combine(_Podatci, "Jezici.sqlite"), "SELECT COUNT(*) FROM OpcijeLokalno"))

        Dim nove As OpcijeLokalno = NoveLokalne()
        Assert.Equal("Blagajna 1", nove.PIme)
        Assert.Equal(32, nove.IspisPosSirinaSlova)
        Assert.False(nove.BACK)
        ' Loading at a start must not write the half-loaded options back.
        Assert.Equal(0, nove.ProvjeraZaNadogranje)
        ' A third instance still reads 0, so loading in nove did not write back over the stored
        ' row.
        Assert.Equal(0, NoveLokalne().ProvjeraZaNadogranje)
    End Sub

    <Fact>
    Public Sub Lokalno_Datoteka_SpremaUcitavaIOdbijaDatotekuBezOpcija()
        Dim opcije As OpcijeLokalno = NoveLokalne()
        opcije.IzvodiPath = "/srv/izvodi"
        opcije.DokumentiPDFIspisBrojStranice = 3
        Dim datoteka As String = Path.Combine(_Podatci, "lokalno.xml")
        ' With a path, the options go to that file instead of the database.
        Assert.True(opcije.SpremiSettings(datoteka))

        Dim nove As OpcijeLokalno = NoveLokalne()
        Assert.True(nove.UcitajOpcijeFile(datoteka))
        Assert.Equal("/srv/izvodi", nove.IzvodiPath)
        ' The page number is held as a Byte, so a Byte is compared.
        Assert.Equal(CByte(3), nove.DokumentiPDFIspisBrojStranice)

        Dim strana As String = Path.Combine(_Podatci, "strana.xml")
        ' The root has an Opcije element, but the test expects its attributes to be rejected as
        ' not the needed data.
        File.WriteAllText(strana, "<root><Opcije Nepoznato=""1"" JeMreza=""True"" /></root>")
        Dim rezultat As Boolean = True
        Dim javljeno As List(Of String) = Poruke(DialogResult.OK, Sub() rezultat = nove.UcitajOpcijeFile(strana))
        Assert.False(rezultat)
        Assert.Contains("Datoteka ne sadrži potrebne podatke.", Assert.Single(javljeno))
    End Sub

    <Fact>
    Public Sub ConnectionString_TvrtkaIMreza()
        Dim opcije As OpcijeLokalno = NoveLokalne()
        ' Paths are joined with a forward slash, and both connection strings use New=False, so
        ' neither database is created when it is missing.
        Assert.Equal("Data Source=" & _Podatci & "/Baza.db;Version=3;New=False;Compress=True;", opcije.ConnectionString)
        Assert.Equal("Data Source=" & _Podatci & "/Jezici.sqlite;Version=3;New=False;Compress=True;", opcije.ConnectionStringJezici)

        opcije.IDTvrtke = 4
        Assert.Equal(_Podatci & "/4", opcije.DatabaseTvrtkaDirectory)
        ' Setting IDTvrtke alone moves ConnectionString to the company's subfolder "4".
        Assert.Equal("Data Source=" & _Podatci & "/4/Baza.db;Version=3;New=False;Compress=True;", opcije.ConnectionString)

        ' On a network without MrezniDirektorij the local folder stays.
        opcije.JeMreza = True
        opcije.GenerirajConnectionString()
        Assert.Equal(_Podatci, opcije.DatabaseDirectory)
        opcije.MrezniDirektorij = "/mnt/server/podatci"
        opcije.GenerirajConnectionString()
        Assert.Equal("Data Source=/mnt/server/podatci/4/Baza.db;Version=3;New=False;Compress=True;", opcije.ConnectionString)
        ' The log database sits at the network folder's root with New=True, not in the company
        ' subfolder.
        Assert.Equal("Data Source=/mnt/server/podatci/FakturiranjeLog.db;Version=3;New=True;Compress=True;", opcije.ConnectionStringLog)
    End Sub

    <Fact>
    Public Sub Prijava_AktivniOperaterSaSifromILozinkom()
        ' Both operators store the same encrypted password. They differ only in Aktivan: 1 for ID
        ' 7 and 0 for ID 8.
        Dim lozinka As String = New Encoder("<LOZINKA_ENCODER_KEY>").EnigmaEncrypt("tajna")
        Sql(Path.Combine(_Podatci, "Baza.db"), "INSERT INTO Operateri(ID, Ime, Sifra, Lozinka, Aktivan) VALUES (7, 'Ana', 'ana', @p0, 1), (8, 'Ivo', 'ivo', @p0, 0)", lozinka)
        Dim opcije As OpcijeLokalno = NoveLokalne()

        ' These two names are accepted with no row in Operateri.
        Assert.True(opcije.ProvijeraUserName("Serviser"))
        Assert.True(opcije.ProvijeraUserName("master"))
        Assert.True(opcije.ProvijeraUserName("ana"))
        ' Operator 8 is inactive, so it is refused by name as well as by password.
        Assert.False(opcije.ProvijeraUserName("ivo"))
        Assert.False(opcije.ProvijeraUserName("nitko"))

        ' A match gives the operator's ID, 7, and any failure gives -1.
        Assert.Equal(7, opcije.ProvijeraLozinka("ana", "tajna"))
        Assert.Equal(-1, opcije.ProvijeraLozinka("ana", "kriva"))
        Assert.Equal(-1, opcije.ProvijeraLozinka("ivo", "tajna"))
    End Sub

    <Fact>
    Public Sub Tvrtka_SpremaIUcitavaIzBazeIDatoteke()
        Dim lokalno As OpcijeLokalno = NoveLokalne()
        ' The OpcijeTvrtka is built without arguments, yet the query below finds its row under
        ' IDTvrtka 2. The test therefore relies on it following lokalno's company ID.
        lokalno.IDTvrtke = 2
        Dim tvrtka As New OpcijeTvrtka()
        tvrtka.eRacuniPass = "eRačun lozinka"
        tvrtka.DnevniPolog = 1250.5D
        tvrtka.FakturaKolicinaDecimala = 3
        tvrtka.FiskalizacijaPocetakNumeracijaDatum = New Date(2025, 1, 1, 7, 30, 0)
        tvrtka.GDPR = True
        tvrtka.OIB = "12345678901"
        Assert.True(tvrtka.SpremiSettings())

        Dim spremljeno As String = CStr(Vrijednost(Path.Combine(_Podatci, "Jezici.sqlite"), "SELECT OpcijeString FROM Opcije WHERE IDTvrtka = 2"))
        ' The stored attribute differs from the plain text, yet both load paths below give the
        ' plain text back.
        Assert.NotEqual("eRačun lozinka", Atribut(spremljeno, "eRacuniPass"))

        Dim datoteka As String = Path.Combine(_Podatci, "tvrtka.xml")
        Assert.True(tvrtka.SpremiSettings(datoteka))

        ' The same checks run for loading from the database and for loading from the file.
        For Each ucitaj As Func(Of OpcijeTvrtka, Boolean) In {Function(t As OpcijeTvrtka) t.UcitajOpcije(), Function(t As OpcijeTvrtka) t.UcitajOpcijeFile(datoteka)}
            Dim nova As New OpcijeTvrtka()
            Assert.True(ucitaj(nova))
            Assert.Equal("eRačun lozinka", nova.eRacuniPass)
            Assert.Equal(1250.5D, nova.DnevniPolog)
            Assert.Equal(CByte(3), nova.FakturaKolicinaDecimala)
            Assert.Equal(New Date(2025, 1, 1, 7, 30, 0), nova.FiskalizacijaPocetakNumeracijaDatum)
            Assert.True(nova.GDPR)
            Assert.Equal("12345678901", nova.OIB)
        Next

        ' Another company has no row yet.
        lokalno.IDTvrtke = 5
        ' With IDTvrtke changed to 5, no row exists and loading returns False.
        Assert.False(New OpcijeTvrtka().UcitajOpcije())

        ' A database that cannot be opened gives False.
        Dim bezBaze As New OpcijeLokalno(Path.Combine(_Podatci, "nema"), False, AppDomain.CurrentDomain.BaseDirectory)
        ' After bezBaze points at a missing folder, saving company options through it fails with
        ' False instead of throwing.
        Assert.False(New OpcijeTvrtka().SpremiSettings())
    End Sub

    <Fact>
    Public Sub Tvrtka_AdresaIServisneOznake()
        Dim tvrtka As New OpcijeTvrtka()
        tvrtka.Adresa = "Ilica"
        Assert.Equal("Ilica", tvrtka.DajPunuAdresu())
        tvrtka.AdresaKBR = "12a"
        ' The number is added after a space, and with no number the street stands alone.
        Assert.Equal("Ilica 12a", tvrtka.DajPunuAdresu())

        Dim promjene As Integer = 0
        AddHandler tvrtka.ServisDodatnoPromijenjen, Sub() promjene += 1
        tvrtka.ServisNaziv = "Uređaj"
        tvrtka.ServisOpisKvara = "Kvar"
        tvrtka.ServisDodatno6 = "Jamstvo"
        tvrtka.ServisDodatno6 = "Jamstvo"
        ' The repeated identical set still raises the event, giving four in total, so there is no
        ' check for an unchanged value.
        Assert.Equal(4, promjene)
        Assert.Equal("Uređaj : ", tvrtka.ServisNazivDT)
        ' The display text is the value followed by " : ".
        Assert.Equal("Jamstvo : ", tvrtka.ServisDodatnoDT6)
    End Sub

    <Fact>
    Public Sub SVE_SvakiObjektDobivaSvojeOpcije()
        ' The all-options file reads the three registered objects and gives each its own back.
        Dim lokalno As OpcijeLokalno = NoveLokalne()
        Dim tvrtka As New OpcijeTvrtka()
        Dim operater As New OpcijeOperater()
        lokalno.SpremanjePdfPath = "/home/pdf"
        tvrtka.eRacuniPass = "sve lozinka"
        tvrtka.Banka = "Banka d.d."
        Dim datoteka As String = Path.Combine(_Podatci, "sve.xml")
        ' A single file holds the options of the local, company and operator objects.
        Assert.True(lokalno.SpremiSettingsSVE(datoteka))

        Dim novoLokalno As OpcijeLokalno = NoveLokalne()
        Dim novaTvrtka As New OpcijeTvrtka()
        Dim noviOperater As New OpcijeOperater()
        ' The company and operator objects were built before loading, so the load fills them as
        ' well as novoLokalno.
        Assert.True(novoLokalno.UcitajOpcijeFileSVE(datoteka))
        Assert.Equal("/home/pdf", novoLokalno.SpremanjePdfPath)
        Assert.Equal("Banka d.d.", novaTvrtka.Banka)
        Assert.Equal("sve lozinka", novaTvrtka.eRacuniPass)
    End Sub

    <Fact>
    Public Sub Logo_NaMreziSeKopiraLokalno()
        Dim mreza As String = NovaMapa()
        File.WriteAllText(Path.Combine(mreza, "logo.png"), "logo v1")
        Dim opcije As OpcijeLokalno = NoveLokalne()
        opcije.JeMreza = True
        opcije.MrezniDirektorij = mreza

        ' Only the file name counts: logo.png is looked up in MrezniDirektorij, whatever folder
        ' the given path names.
        Assert.True(opcije.ProvijeriSliku(Path.Combine("/drugdje", "logo.png")))
        Dim lokalna As String = opcije.DajLogoPath("/drugdje/logo.png")
        Assert.Equal("logo v1", File.ReadAllText(lokalna))

        ' A copy of another length is replaced.
        File.WriteAllText(Path.Combine(mreza, "logo.png"), "logo druga verzija")
        Assert.True(opcije.ProvijeriSliku("logo.png"))
        ' The new text is 18 characters against 7, so the local copy is replaced.
        Assert.Equal("logo druga verzija", File.ReadAllText(lokalna))

        ' Off the network the path stays as given.
        opcije.JeMreza = False
        ' The network flag, not the file, decides whether the local copy path is returned.
        Assert.Equal("/drugdje/logo.png", opcije.DajLogoPath("/drugdje/logo.png"))
    End Sub

    <Fact>
    Public Sub PosPisac_ZadrzavaInstaliraniBriseNepoznati()
        ' A printer queue of CUPS, which cupsd serves (see README).
        Process.Start("lpadmin", "-p EnterprisePOS -E -v file:///dev/null").WaitForExit()
        ' The queue is removed in Finally, so a failed assertion does not leave it behind for
        ' later runs.
        Try
            Dim opcije As OpcijeLokalno = NoveLokalne()
            opcije.IspisPOSPrinter = "EnterprisePOS"
            opcije.provjeriImePos()
            ' A queue known to CUPS is kept.
            Assert.Equal("EnterprisePOS", opcije.IspisPOSPrinter)

            opcije.IspisPOSPrinter = "Nepostojeci"
            opcije.provjeriImePos()
            ' An unknown name is cleared to an empty string.
            Assert.Equal(String.Empty, opcije.IspisPOSPrinter)

            ' None set: only a printer named Generic / Text Only is picked, and CUPS has none.
            opcije.provjeriImePos()
            Assert.Equal(String.Empty, opcije.IspisPOSPrinter)
        Finally
            ' This removes the queue made at the start.
            Process.Start("lpadmin", "-x EnterprisePOS").WaitForExit()
        End Try
    End Sub

End Class
