Imports System.ComponentModel
Imports System.Data.SQLite
Public Class OpcijeTvrtka
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Backing field for the loading flag. It starts as False, so SpremiSettings works on a new
    ''' instance until a caller sets Ucitavam to True around a load.
    ''' </summary>
    Private _Ucitavam As Boolean = False

    ''' <summary>
    ''' Because of this attribute, the loading flag is never saved or loaded.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("READONLY")>
    Property Ucitavam As Boolean
        Get
            Return _Ucitavam
        End Get
        Set(ByVal value As Boolean)
            _Ucitavam = value
        End Set
    End Property
    '===================================================================================================================
    ' PODACI TVRTKE
    '===================================================================================================================
    ' Podaci koji se koriste za ispis na dokumentima
    '===================================================================================================================

    Private _PotpisDirektor As String = String.Empty
    ''' <summary>
    ''' A plain String option like this one has a setter and no attributes. SpremiSettings therefore
    ''' writes it as an XML attribute named after the property, and UcitajXmlOpcije writes it back
    ''' through this setter. The setter raises no PropertyChanged, so a bound control is not told
    ''' when a load or other code changes the value. Only setters that call NotifyPropertyChanged
    ''' refresh bindings.
    ''' </summary>
    Public Property PotpisDirektor() As String
        Get
            Return _PotpisDirektor
        End Get
        Set(ByVal Value As String)
            _PotpisDirektor = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts as String.Empty, so a new instance saves an empty attribute value for it. Loading
    ''' that empty value sets it back to String.Empty.
    ''' </summary>
    Private _SWIFT As String = String.Empty
    Public Property SWIFT() As String
        Get
            Return _SWIFT
        End Get
        Set(ByVal Value As String)
            _SWIFT = Value
        End Set
    End Property

    ''' <summary>
    ''' IBAN and IBAN1 are two separate slots that share the same save and load path. The setter
    ''' stores whatever text it is given, with no format check, and nothing here keeps the two in
    ''' step.
    ''' </summary>
    Private _IBAN As String = String.Empty
    Public Property IBAN() As String
        Get
            Return _IBAN
        End Get
        Set(ByVal Value As String)
            _IBAN = Value
        End Set
    End Property

    Private _IBAN1 As String = String.Empty
    Public Property IBAN1() As String
        Get
            Return _IBAN1
        End Get
        Set(ByVal Value As String)
            _IBAN1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Saved and loaded as plain text like the other account fields. An attribute missing from
    ''' loaded XML leaves the current value in place.
    ''' </summary>
    Private _DevizniRacun As String = String.Empty
    Public Property DevizniRacun() As String
        Get
            Return _DevizniRacun
        End Get
        Set(ByVal Value As String)
            _DevizniRacun = Value
        End Set
    End Property


    ''' <summary>
    ''' Banka and Ziro, and Banka1 and Ziro1, are stored as four independent strings. This class
    ''' does not pair or validate them; each is its own XML attribute.
    ''' </summary>
    Private _Banka As String = String.Empty
    Public Property Banka() As String
        Get
            Return _Banka
        End Get
        Set(ByVal Value As String)
            _Banka = Value
        End Set
    End Property

    Private _Ziro As String = String.Empty
    Public Property Ziro() As String
        Get
            Return _Ziro
        End Get
        Set(ByVal Value As String)
            _Ziro = Value
        End Set
    End Property

    Private _Banka1 As String = String.Empty
    Public Property Banka1() As String
        Get
            Return _Banka1
        End Get
        Set(ByVal Value As String)
            _Banka1 = Value
        End Set
    End Property

    Private _Ziro1 As String = String.Empty
    Public Property Ziro1() As String
        Get
            Return _Ziro1
        End Get
        Set(ByVal Value As String)
            _Ziro1 = Value
        End Set
    End Property
    '-------------------------------------------------------------------------------------------------------------------
    Private _Posta As String = String.Empty
    ''' <summary>
    ''' The contact block from here to MB holds free text. Each field is saved under its own
    ''' property name, so renaming any of these properties leaves older saved values unread.
    ''' </summary>
    Public Property Posta() As String
        Get
            Return _Posta
        End Get
        Set(ByVal Value As String)
            _Posta = Value
        End Set
    End Property

    Private _Kontakt As String = String.Empty
    Public Property Kontakt() As String
        Get
            Return _Kontakt
        End Get
        Set(ByVal Value As String)
            _Kontakt = Value
        End Set
    End Property

    Private _Telefon As String = String.Empty
    Public Property Telefon() As String
        Get
            Return _Telefon
        End Get
        Set(ByVal Value As String)
            _Telefon = Value
        End Set
    End Property

    Private _Mobitel As String = String.Empty
    Public Property Mobitel() As String
        Get
            Return _Mobitel
        End Get
        Set(ByVal Value As String)
            _Mobitel = Value
        End Set
    End Property

    Private _Fax As String = String.Empty
    Public Property Fax() As String
        Get
            Return _Fax
        End Get
        Set(ByVal Value As String)
            _Fax = Value
        End Set
    End Property

    Private _Mail As String = String.Empty
    Public Property Mail() As String
        Get
            Return _Mail
        End Get
        Set(ByVal Value As String)
            _Mail = Value
        End Set
    End Property

    Private _Web As String = String.Empty
    Public Property WEB() As String
        Get
            Return _Web
        End Get
        Set(ByVal Value As String)
            _Web = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as typed. The class applies no length or checksum rule to OIB, GLN, MBS or
    ''' MB.
    ''' </summary>
    Private _OIB As String = String.Empty
    Public Property OIB() As String
        Get
            Return _OIB
        End Get
        Set(ByVal Value As String)
            _OIB = Value
        End Set
    End Property

    Private _GLN As String = String.Empty
    Public Property GLN() As String
        Get
            Return _GLN
        End Get
        Set(ByVal Value As String)
            _GLN = Value
        End Set
    End Property

    Private _MBS As String = String.Empty
    Public Property MBS() As String
        Get
            Return _MBS
        End Get
        Set(ByVal Value As String)
            _MBS = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a String rather than Decimal, so it is saved verbatim and does not take the OA
    ''' currency path that DnevniPolog uses.
    ''' </summary>
    Private _TemeljniKapital As String = String.Empty
    Public Property TemeljniKapital() As String
        Get
            Return _TemeljniKapital
        End Get
        Set(ByVal Value As String)
            _TemeljniKapital = Value
        End Set
    End Property


    Private _OdgovornaOsoba As String = String.Empty
    Public Property OdgovornaOsoba() As String
        Get
            Return _OdgovornaOsoba
        End Get
        Set(ByVal Value As String)
            _OdgovornaOsoba = Value
        End Set
    End Property

    ''' <summary>
    ''' MB is saved and loaded like the other plain String options.
    ''' </summary>
    Private _MB As String = String.Empty
    Public Property MB() As String
        Get
            Return _MB
        End Get
        Set(ByVal Value As String)
            _MB = Value
        End Set
    End Property
    '-----------------------------------------------------------------------
    Private _Dodatno As String = String.Empty
    ''' <summary>
    ''' Dodatno and Dodatno1 are two free-text slots with no notification, saved like the fields
    ''' above.
    ''' </summary>
    Public Property Dodatno() As String
        Get
            Return _Dodatno
        End Get
        Set(ByVal Value As String)
            _Dodatno = Value
        End Set
    End Property

    Private _Dodatno1 As String = String.Empty
    Public Property Dodatno1() As String
        Get
            Return _Dodatno1
        End Get
        Set(ByVal Value As String)
            _Dodatno1 = Value
        End Set
    End Property
    '-------------------------------------------------------------------------------------------------------------------
    Private _Sjediste As String = String.Empty
    ''' <summary>
    ''' Sjediste, Drzava, Adresa, AdresaKBR and PDV_ID are plain strings. Adresa and AdresaKBR are
    ''' also combined by DajPunuAdresu.
    ''' </summary>
    Public Property Sjediste() As String
        Get
            Return _Sjediste
        End Get
        Set(ByVal Value As String)
            _Sjediste = Value
        End Set
    End Property

    Private _Drzava As String = String.Empty
    Public Property Drzava() As String
        Get
            Return _Drzava
        End Get
        Set(ByVal Value As String)
            _Drzava = Value
        End Set
    End Property

    Private _Adresa As String = String.Empty
    Public Property Adresa() As String
        Get
            Return _Adresa
        End Get
        Set(ByVal Value As String)
            _Adresa = Value
        End Set
    End Property

    ''' <summary>
    ''' This suffix field is what DajPunuAdresu tests for length before appending it to the street.
    ''' </summary>
    Private _AdresaKBR As String = String.Empty
    Public Property AdresaKBR() As String
        Get
            Return _AdresaKBR
        End Get
        Set(ByVal Value As String)
            _AdresaKBR = Value
        End Set
    End Property

    Private _PDV_ID As String = String.Empty
    Public Property PDV_ID() As String
        Get
            Return _PDV_ID
        End Get
        Set(ByVal Value As String)
            _PDV_ID = Value
        End Set
    End Property
    '-------------------------------------------------------------------------------------------------------------------
    Private _TrgovackiSud As String = String.Empty
    Public Property TrgovackiSud() As String
        Get
            Return _TrgovackiSud
        End Get
        Set(ByVal Value As String)
            _TrgovackiSud = Value
        End Set
    End Property

    ''' <summary>
    ''' DnevniPolog is the only Decimal option in the class, so it is the only one that takes the OA
    ''' currency branch in SpremiSettings. It has no initializer and starts at 0, which is saved as
    ''' "0".
    ''' </summary>
    Private _DnevniPolog As Decimal
    Public Property DnevniPolog() As Decimal
        Get
            Return _DnevniPolog
        End Get
        Set(ByVal Value As Decimal)
            _DnevniPolog = Value
        End Set
    End Property

    ''' <summary>
    ''' These default texts are what a new instance holds until a load replaces them. Any attribute
    ''' found in loaded XML overwrites the default, even an empty one, so an empty saved value stays
    ''' empty and does not fall back to this text.
    ''' </summary>
    Private _OdobrenjeNaslov As String = "Obavijest o knjiženju br."
    Public Property OdobrenjeNaslov() As String
        Get
            Return _OdobrenjeNaslov
        End Get
        Set(ByVal Value As String)
            _OdobrenjeNaslov = Value
        End Set
    End Property

    Private _OdobrenjeBrojRacun As String = "Odobravamo Vas po računu br. ."
    Public Property OdobrenjeBrojRacun() As String
        Get
            Return _OdobrenjeBrojRacun
        End Get
        Set(ByVal Value As String)
            _OdobrenjeBrojRacun = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty by default. Together with OdobrenjeTekstPoslije it is saved like any other string
    ''' option.
    ''' </summary>
    Private _OdobrenjeTekstPrije As String = String.Empty
    Public Property OdobrenjeTekstPrije() As String
        Get
            Return _OdobrenjeTekstPrije
        End Get
        Set(ByVal Value As String)
            _OdobrenjeTekstPrije = Value
        End Set
    End Property

    Private _OdobrenjeTekstPoslije As String = String.Empty
    Public Property OdobrenjeTekstPoslije() As String
        Get
            Return _OdobrenjeTekstPoslije
        End Get
        Set(ByVal Value As String)
            _OdobrenjeTekstPoslije = Value
        End Set
    End Property

    ''' <summary>
    ''' Default label text. Like OdobrenjeTekstOdgovornaOsoba, it is overwritten only by a load or
    ''' an explicit set.
    ''' </summary>
    Private _OdobrenjeTekstKupac As String = "Potvrda suglasnog knjiženja"
    Public Property OdobrenjeTekstKupac() As String
        Get
            Return _OdobrenjeTekstKupac
        End Get
        Set(ByVal Value As String)
            _OdobrenjeTekstKupac = Value
        End Set
    End Property

    Private _OdobrenjeTekstOdgovornaOsoba As String = "Odobrio"
    Public Property OdobrenjeTekstOdgovornaOsoba() As String
        Get
            Return _OdobrenjeTekstOdgovornaOsoba
        End Get
        Set(ByVal Value As String)
            _OdobrenjeTekstOdgovornaOsoba = Value
        End Set
    End Property
    '=-----------------------------------------------------------------------------------------------
    ' SQLite nema boolean pa se mora izvuć manualno u property
    ' pazim da sve konverzije u fje i propery budu napravljene na isti način
    '          provjere idu kao ako je 1 True, u suprotnom False,
    '-----------------------------------------------------------------------------------------------

    Private _GDPR As Byte = 0
    ''' <summary>
    ''' The Byte backing fields in this class are private and written only by their setters, so they
    ''' hold only 0 or 1. The getters test either = 1 or = 0, and both give the same result for
    ''' those values.
    ''' </summary>
    Public Property GDPR() As Boolean
        Get
            ' Only the stored value 1 reads as True. Other getters in this class test "= 0"
            ' instead; for the 0 and 1 that the setters write, both forms agree.
            If _GDPR = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' Maps the Boolean to 0 or 1. The property type is Boolean, so SpremiSettings still
            ' saves "True" or "False" for it, and this Byte never appears in the XML.
            If Value Then
                _GDPR = 1
            Else
                _GDPR = 0
            End If
            ' Raised on every set, even when the stored byte does not change.
            NotifyPropertyChanged("GDPR")
        End Set
    End Property

    '=-----------------------------------------------------------------------------------------------
    ' OPCIJE ZA FAKTURA
    '=-----------------------------------------------------------------------------------------------

    Private _FakturaKolicinaDecimala As Byte = 2
    ''' <summary>
    ''' A Byte option, written as a plain number such as "2" and read back with CByte. The field
    ''' default of 2 applies when the XML has no attribute for it.
    ''' </summary>
    Public Property FakturaKolicinaDecimala() As Byte
        Get
            Return _FakturaKolicinaDecimala
        End Get
        Set(ByVal Value As Byte)
            _FakturaKolicinaDecimala = Value
        End Set
    End Property

    Private _FakturaCijenaDecimala As Byte = 2
    ''' <summary>
    ''' Same Byte path as FakturaKolicinaDecimala, with its own default of 2. The two are
    ''' independent.
    ''' </summary>
    Public Property FakturaCijenaDecimala() As Byte
        Get
            Return _FakturaCijenaDecimala
        End Get
        Set(ByVal Value As Byte)
            _FakturaCijenaDecimala = Value
        End Set
    End Property

    ''' <summary>
    ''' The field is a Byte, but the property type is Boolean, and SpremiSettings switches on the
    ''' property type. This option is therefore saved as "True" or "False", not 0 or 1. If the
    ''' property type were changed to Byte, older saved text such as "True" would make CByte throw,
    ''' and the option would be skipped on load.
    ''' </summary>
    Private _FakturaNabCijenaExcel As Byte
    Public Property FakturaNabCijenaExcel() As Boolean
        Get
            If _FakturaNabCijenaExcel = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _FakturaNabCijenaExcel = 1
            Else
                _FakturaNabCijenaExcel = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' The field starts at 1, so the property reads True on a new instance. It is saved as Boolean
    ''' text.
    ''' </summary>
    Private _FakturaNabCijenaExcelMetoda As Byte = 1
    Public Property FakturaNabCijenaExcelMetoda() As Boolean
        Get
            If _FakturaNabCijenaExcelMetoda = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _FakturaNabCijenaExcelMetoda = 1
            Else
                _FakturaNabCijenaExcelMetoda = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Also defaults to 1, so it reads True. As with the other flags in this group, the setter
    ''' raises no PropertyChanged.
    ''' </summary>
    Private _FakturaIspisFiskal As Byte = 1
    Public Property FakturaIspisFiskal() As Boolean
        Get
            If _FakturaIspisFiskal = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _FakturaIspisFiskal = 1
            Else
                _FakturaIspisFiskal = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Three parallel name strings, each saved as its own attribute. Nothing here links them to the
    ''' matching FakturaBrojUredjaja values.
    ''' </summary>
    Private _FakturaNazivPoslovneVeleprodaja As String = String.Empty
    Public Property FakturaNazivPoslovneVeleprodaja() As String
        Get
            Return _FakturaNazivPoslovneVeleprodaja
        End Get
        Set(ByVal Value As String)
            _FakturaNazivPoslovneVeleprodaja = Value
        End Set
    End Property

    Private _FakturaNazivPoslovneMaloprodaja As String = String.Empty
    Public Property FakturaNazivPoslovneMaloprodaja() As String
        Get
            Return _FakturaNazivPoslovneMaloprodaja
        End Get
        Set(ByVal Value As String)
            _FakturaNazivPoslovneMaloprodaja = Value
        End Set
    End Property
    Private _FakturaNazivPoslovnePredujmovi As String = String.Empty
    Public Property FakturaNazivPoslovnePredujmovi() As String
        Get
            Return _FakturaNazivPoslovnePredujmovi
        End Get
        Set(ByVal Value As String)
            _FakturaNazivPoslovnePredujmovi = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores whatever text it is given, even though the name suggests a number. No
    ''' parsing happens on save or load.
    ''' </summary>
    Private _FakturaBrojUredjajaVeleprodaja As String = String.Empty
    Public Property FakturaBrojUredjajaVeleprodaja() As String
        Get
            Return _FakturaBrojUredjajaVeleprodaja
        End Get
        Set(ByVal Value As String)
            _FakturaBrojUredjajaVeleprodaja = Value
        End Set
    End Property

    Private _FakturaBrojUredjajaMaloprodaja As String = String.Empty
    Public Property FakturaBrojUredjajaMaloprodaja() As String
        Get
            Return _FakturaBrojUredjajaMaloprodaja
        End Get
        Set(ByVal Value As String)
            _FakturaBrojUredjajaMaloprodaja = Value
        End Set
    End Property

    Private _FakturaBrojUredjajaPredujmovi As String = String.Empty
    Public Property FakturaBrojUredjajaPredujmovi() As String
        Get
            Return _FakturaBrojUredjajaPredujmovi
        End Get
        Set(ByVal Value As String)
            _FakturaBrojUredjajaPredujmovi = Value
        End Set
    End Property

    ''' <summary>
    ''' A Byte option defaulting to 0. This class treats it as a plain number; what each value
    ''' selects is decided by the code that reads it.
    ''' </summary>
    Private _NumeriranjeRacuna As Byte = 0
    Public Property NumeriranjeRacuna() As Byte
        Get
            Return _NumeriranjeRacuna
        End Get
        Set(ByVal Value As Byte)
            _NumeriranjeRacuna = Value
        End Set
    End Property
    ''' <summary>
    ''' The default template is saved and loaded verbatim. This class does not expand the
    ''' angle-bracket tokens.
    ''' </summary>
    Private _NumeriranjeCustomString As String = "<BBB>/<GGGG>"
    Public Property NumeriranjeCustomString() As String
        Get
            Return _NumeriranjeCustomString
        End Get
        Set(ByVal Value As String)
            _NumeriranjeCustomString = Value
        End Set
    End Property

    ''' <summary>
    ''' Int32 options are written with ToString and read back with CInt. A non-numeric attribute
    ''' makes CInt throw, and the option keeps its current value.
    ''' </summary>
    Private _NumeriranjeStart As Integer = 1
    Public Property NumeriranjeStart() As Integer
        Get
            Return _NumeriranjeStart
        End Get
        Set(ByVal Value As Integer)
            _NumeriranjeStart = Value
        End Set
    End Property

    ''' <summary>
    ''' A Byte option with default 0, saved as a number. Values up to 255 round-trip.
    ''' </summary>
    Private _NumeriranjeInterval As Byte = 0
    Public Property NumeriranjeInterval() As Byte
        Get
            Return _NumeriranjeInterval
        End Get
        Set(ByVal Value As Byte)
            _NumeriranjeInterval = Value
        End Set
    End Property

    ''' <summary>
    ''' Byte-backed flag that starts at 1, so it reads True. It is saved as Boolean text.
    ''' </summary>
    Private _FakturaIspisSatMinuta As Byte = 1
    Public Property FakturaIspisSatMinuta() As Boolean
        Get
            If _FakturaIspisSatMinuta = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _FakturaIspisSatMinuta = 1
            Else
                _FakturaIspisSatMinuta = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default is built with DateTime's year, month, day constructor, so its Kind is
    ''' Unspecified. ToBinary and FromBinary in the save and load code preserve that Kind on a round
    ''' trip.
    ''' </summary>
    Private _FiskalizacijaPocetakNumeracijaDatum As DateTime = New DateTime(2013, 4, 1)
    Public Property FiskalizacijaPocetakNumeracijaDatum() As DateTime
        Get
            Return _FiskalizacijaPocetakNumeracijaDatum
        End Get
        Set(ByVal Value As DateTime)
            _FiskalizacijaPocetakNumeracijaDatum = Value
            NotifyPropertyChanged("FiskalizacijaPocetakNumeracijaDatum")
        End Set
    End Property
    ''' <summary>
    ''' These Boolean flags store the value directly and default to False. Unlike the Byte-backed
    ''' flags in the Faktura block, each setter raises PropertyChanged with its own property name.
    ''' </summary>
    Private _FiskalizacijaPocetakNumeracijaOdJedan As Boolean
    Public Property FiskalizacijaPocetakNumeracijaOdJedan() As Boolean
        Get
            Return _FiskalizacijaPocetakNumeracijaOdJedan
        End Get
        Set(ByVal Value As Boolean)
            _FiskalizacijaPocetakNumeracijaOdJedan = Value
            NotifyPropertyChanged("FiskalizacijaPocetakNumeracijaOdJedan")
        End Set
    End Property
    Private _FiskalizacijaNumeracijaMaloprodaja As Boolean
    Public Property FiskalizacijaNumeracijaMaloprodaja() As Boolean
        Get
            Return _FiskalizacijaNumeracijaMaloprodaja
        End Get
        Set(ByVal Value As Boolean)
            _FiskalizacijaNumeracijaMaloprodaja = Value
            NotifyPropertyChanged("FiskalizacijaNumeracijaMaloprodaja")
        End Set
    End Property
    Private _FiskalizacijaNumeracijaVeleprodaja As Boolean
    Public Property FiskalizacijaNumeracijaVeleprodaja() As Boolean
        Get
            Return _FiskalizacijaNumeracijaVeleprodaja
        End Get
        Set(ByVal Value As Boolean)
            _FiskalizacijaNumeracijaVeleprodaja = Value
            NotifyPropertyChanged("FiskalizacijaNumeracijaVeleprodaja")
        End Set
    End Property
    Private _FiskalizacijaNumeracijaAvans As Boolean
    Public Property FiskalizacijaNumeracijaAvans() As Boolean
        Get
            Return _FiskalizacijaNumeracijaAvans
        End Get
        Set(ByVal Value As Boolean)
            _FiskalizacijaNumeracijaAvans = Value
            NotifyPropertyChanged("FiskalizacijaNumeracijaAvans")
        End Set
    End Property

    ''' <summary>
    ''' A default template string, kept verbatim like NumeriranjeCustomString. This class does not
    ''' replace the tokens in it.
    ''' </summary>
    Private _DodajUArtikalNazivTekst As String = "Rata <RATA>/<RATA_UKUPNO>"
    Public Property DodajUArtikalNazivTekst() As String
        Get
            Return _DodajUArtikalNazivTekst
        End Get
        Set(ByVal Value As String)
            _DodajUArtikalNazivTekst = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 1, so document entry reads True by default.
    ''' </summary>
    Private _DokumentUnosRabat As Byte = 1
    Public Property DokumentUnosRabat() As Boolean
        Get
            If _DokumentUnosRabat = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' The single-line If writes only 0 or 1, which keeps the "= 1" test in the getter
            ' reliable. PropertyChanged then fires unconditionally.
            If Value Then _DokumentUnosRabat = 1 Else _DokumentUnosRabat = 0
            NotifyPropertyChanged("DokumentUnosRabat")
        End Set
    End Property

    Private _DokumentUnosRbr As Byte = 1
    Public Property DokumentUnosRbr() As Boolean
        Get
            If _DokumentUnosRbr = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then _DokumentUnosRbr = 1 Else _DokumentUnosRbr = 0
            NotifyPropertyChanged("DokumentUnosRbr")
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as DokumentUnosRabat and DokumentUnosRbr, written with a block If. It also
    ''' defaults to True.
    ''' </summary>
    Private _DokumentUnosPopust As Byte = 1
    Public Property DokumentUnosPopust() As Boolean
        Get
            If _DokumentUnosPopust = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _DokumentUnosPopust = 1
            Else
                _DokumentUnosPopust = 0
            End If
            NotifyPropertyChanged("DokumentUnosPopust")
        End Set
    End Property

    Private _StriktnoRacunanje As Byte = 1
    Public Property StriktnoRacunanje() As Boolean
        Get
            ' The comparison gives the Boolean directly. This matches the If forms elsewhere
            ' because the setter stores only 0 or 1.
            Return _StriktnoRacunanje = 1
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _StriktnoRacunanje = 1
            Else
                _StriktnoRacunanje = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' A Byte option with default 0, which ZaokruzivanjeDecimala turns into
    ''' MidpointRounding.ToEven. A value loaded from a file such as 7 also reads as AwayFromZero,
    ''' because only 0 is tested.
    ''' </summary>
    Private _NacinZaokruzivanje As Byte
    Public Property NacinZaokruzivanje() As Byte
        Get
            Return _NacinZaokruzivanje
        End Get
        Set(ByVal Value As Byte)
            _NacinZaokruzivanje = Value
        End Set
    End Property

    ''' <summary>
    ''' Being read-only, its CanWrite is False, so the save and load filters skip it even apart from
    ''' the attribute.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("Opcija")>
    ReadOnly Property ZaokruzivanjeDecimala As MidpointRounding
        Get
            ' 0 selects banker's rounding, so 2.5 becomes 2 and 3.5 becomes 4. Any other value
            ' rounds away from zero, so 2.5 becomes 3. This property is derived and is not saved.
            If _NacinZaokruzivanje = 0 Then
                Return System.MidpointRounding.ToEven
            Else
                Return MidpointRounding.AwayFromZero
            End If
        End Get
    End Property

    ''' <summary>
    ''' The trailing space is part of the default value and survives a save and load. Editing the
    ''' prefix without it changes the generated text.
    ''' </summary>
    Private _AutoSifraArtikliPrefiks As String = "ROB "
    Public Property AutoSifraArtikliPrefiks() As String
        Get
            Return _AutoSifraArtikliPrefiks
        End Get
        Set(ByVal Value As String)
            _AutoSifraArtikliPrefiks = Value
        End Set
    End Property

    ''' <summary>
    ''' Default prefix for services, with a trailing space like the article prefix. The suffixes
    ''' below default to empty.
    ''' </summary>
    Private _AutoSifraUslugePrefiks As String = "USL "
    Public Property AutoSifraUslugePrefiks() As String
        Get
            Return _AutoSifraUslugePrefiks
        End Get
        Set(ByVal Value As String)
            _AutoSifraUslugePrefiks = Value
        End Set
    End Property

    Private _AutoSifraArtikliSufiks As String = String.Empty
    Public Property AutoSifraArtikliSufiks() As String
        Get
            Return _AutoSifraArtikliSufiks
        End Get
        Set(ByVal Value As String)
            _AutoSifraArtikliSufiks = Value
        End Set
    End Property

    Private _AutoSifraUslugeSufiks As String = String.Empty
    Public Property AutoSifraUslugeSufiks() As String
        Get
            Return _AutoSifraUslugeSufiks
        End Get
        Set(ByVal Value As String)
            _AutoSifraUslugeSufiks = Value
        End Set
    End Property

    ''' <summary>
    ''' A Byte option with default 0, saved as a number. This class does not interpret the value.
    ''' </summary>
    Private _AutoSifreNacin As Byte = 0
    Public Property AutoSifreNacin() As Byte
        Get
            Return _AutoSifreNacin
        End Get
        Set(ByVal Value As Byte)
            _AutoSifreNacin = Value
        End Set
    End Property

    ''' <summary>
    ''' Byte-backed flag that starts at 0, so it reads False, and is saved as Boolean text. Any
    ''' nonzero byte reads True, but the setter writes only 0 or 1.
    ''' </summary>
    Private _UracunajOvisneUNabavnuCijenu As Byte
    Public Property UracunajOvisneUNabavnuCijenu() As Boolean
        Get
            If _UracunajOvisneUNabavnuCijenu = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _UracunajOvisneUNabavnuCijenu = 1
            Else
                _UracunajOvisneUNabavnuCijenu = 0
            End If
        End Set
    End Property


    ''' <summary>
    ''' An Integer option with default 1 and no Bool wrapper, so the stored number is exposed as is
    ''' and saved as Int32.
    ''' </summary>
    Private _UslugeNazivUnique As Integer = 1
    Public Property UslugeNazivUnique() As Integer
        Get
            Return _UslugeNazivUnique
        End Get
        Set(ByVal Value As Integer)
            _UslugeNazivUnique = Value
        End Set
    End Property

    ''' <summary>
    ''' Same Int32 path as UslugeNazivUnique, with default 1.
    ''' </summary>
    Private _ArtikliNazivUnique As Integer = 1
    Public Property ArtikliNazivUnique() As Integer
        Get
            Return _ArtikliNazivUnique
        End Get
        Set(ByVal Value As Integer)
            _ArtikliNazivUnique = Value
        End Set
    End Property

    ''' <summary>
    ''' An Integer with no initializer, so it starts at 0. Its setter notifies bindings.
    ''' </summary>
    Private _RacunRokPlacanja As Integer
    Public Property RacunRokPlacanja() As Integer
        Get
            Return _RacunRokPlacanja
        End Get
        Set(ByVal Value As Integer)
            _RacunRokPlacanja = Value
            NotifyPropertyChanged("RacunRokPlacanja")
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0. The saved value is this Integer, and PartneriNazivUniqueBool reads and writes
    ''' the same field without being saved itself.
    ''' </summary>
    Private _PartneriNazivUnique As Integer
    Public Property PartneriNazivUnique() As Integer
        Get
            Return _PartneriNazivUnique
        End Get
        Set(ByVal Value As Integer)
            _PartneriNazivUnique = Value
        End Set
    End Property

    ''' <summary>
    ''' Any nonzero value reads as True, and the setter writes only 0 or 1. The Integer property
    ''' PartneriNazivUnique is what gets saved; the attribute keeps this wrapper out of the XML.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("Opcija")>
    Property PartneriNazivUniqueBool() As Boolean
        Get
            ' The single-line If returns False only for 0.
            If _PartneriNazivUnique = 0 Then Return False Else Return True
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _PartneriNazivUnique = 1
            Else
                _PartneriNazivUnique = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at 1, so UnosViseProzoraBool reads True by default. The number is what gets saved.
    ''' </summary>
    Private _UnosViseProzora As Integer = 1
    Public Property UnosViseProzora() As Integer
        Get
            Return _UnosViseProzora
        End Get
        Set(ByVal Value As Integer)
            _UnosViseProzora = Value
        End Set
    End Property
    <System.ComponentModel.CategoryAttribute("Opcija")>
    Property UnosViseProzoraBool() As Boolean
        Get
            ' Here only 1 counts as True, unlike PartneriNazivUniqueBool. A stored value of 2
            ' reads as False.
            If _UnosViseProzora = 1 Then Return True Else Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _UnosViseProzora = 1
            Else
                _UnosViseProzora = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Byte-backed flag that defaults to 1. It reads as True unless the byte is 0, and its setter
    ''' notifies.
    ''' </summary>
    Private _ProvjeraUnosCijena As Byte = 1
    Public Property ProvjeraUnosCijena() As Boolean
        Get
            If _ProvjeraUnosCijena = 0 Then Return False Else Return True
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _ProvjeraUnosCijena = 1
            Else
                _ProvjeraUnosCijena = 0
            End If
            NotifyPropertyChanged("ProvjeraUnosCijena")
        End Set
    End Property
    'RADI USPOREDBE PROVJERA U MALOPRODAJNIM DOKUMENTI-MA
    Private _ProvjeraUnosKolicina As Byte = 1
    ''' <summary>
    ''' Same shape as ProvjeraUnosCijena: default True, notifies, and saved as Boolean text.
    ''' </summary>
    Public Property ProvjeraUnosKolicina() As Boolean
        Get
            If _ProvjeraUnosKolicina = 0 Then Return False Else Return True
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _ProvjeraUnosKolicina = 1
            Else
                _ProvjeraUnosKolicina = 0
            End If
            NotifyPropertyChanged("ProvjeraUnosKolicina")
        End Set
    End Property

    '--------------------------------------------------------------------------------------
    Private _SastavniceIspisDodatno As Integer
    ''' <summary>
    ''' An Integer field behind a Boolean property, so the XML holds "True" or "False". The field
    ''' starts at 0, and only 1 reads as True.
    ''' </summary>
    Public Property SastavniceIspisDodatno() As Boolean
        Get
            If _SastavniceIspisDodatno = 1 Then Return True Else Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _SastavniceIspisDodatno = 1
            Else
                _SastavniceIspisDodatno = 0
            End If
        End Set
    End Property

    Private _SastavniceIspisDodatnoKolicina As Integer
    ''' <summary>
    ''' Same as SastavniceIspisDodatno: an Integer field, a Boolean property, default False, and no
    ''' notification.
    ''' </summary>
    Public Property SastavniceIspisDodatnoKolicina() As Boolean
        Get
            If _SastavniceIspisDodatnoKolicina = 1 Then Return True Else Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _SastavniceIspisDodatnoKolicina = 1
            Else
                _SastavniceIspisDodatnoKolicina = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Default print title. The setter notifies bindings, and the title is saved as plain text.
    ''' </summary>
    Private _ServisSkladisteNaslovDokument As String = "POPIS SERVISIRANIH ARTIKALA"
    Public Property ServisSkladisteNaslovDokument() As String
        Get
            Return _ServisSkladisteNaslovDokument
        End Get
        Set(ByVal Value As String)
            _ServisSkladisteNaslovDokument = Value
            NotifyPropertyChanged("ServisSkladisteNaslovDokument")
        End Set
    End Property

    Private _ServisSkladisteIspisPartner As Integer
    ''' <summary>
    ''' The ServisSkladisteIspis flags all use an Integer field behind a Boolean property. They
    ''' default to False, test "= 1" and raise no PropertyChanged.
    ''' </summary>
    Public Property ServisSkladisteIspisPartner() As Boolean
        Get
            If _ServisSkladisteIspisPartner = 1 Then Return True Else Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _ServisSkladisteIspisPartner = 1
            Else
                _ServisSkladisteIspisPartner = 0
            End If
        End Set
    End Property

    Private _ServisSkladisteIspisPeriod As Integer
    Public Property ServisSkladisteIspisPeriod() As Boolean
        Get
            If _ServisSkladisteIspisPeriod = 1 Then Return True Else Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _ServisSkladisteIspisPeriod = 1
            Else
                _ServisSkladisteIspisPeriod = 0
            End If
        End Set
    End Property

    Private _ServisSkladisteIspisFilterGrupa As Integer
    Public Property ServisSkladisteIspisFilterGrupa() As Boolean
        Get
            If _ServisSkladisteIspisFilterGrupa = 1 Then Return True Else Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _ServisSkladisteIspisFilterGrupa = 1
            Else
                _ServisSkladisteIspisFilterGrupa = 0
            End If
        End Set
    End Property
    Private _ServisSkladisteIspisDatum As Integer
    Public Property ServisSkladisteIspisDatum() As Boolean
        Get
            If _ServisSkladisteIspisDatum = 1 Then Return True Else Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _ServisSkladisteIspisDatum = 1
            Else
                _ServisSkladisteIspisDatum = 0
            End If
        End Set
    End Property

    Private _ServisSkladisteIspisKolicinaUkupno As Integer
    Public Property ServisSkladisteIspisKolicinaUkupno() As Boolean
        Get
            If _ServisSkladisteIspisKolicinaUkupno = 1 Then Return True Else Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _ServisSkladisteIspisKolicinaUkupno = 1
            Else
                _ServisSkladisteIspisKolicinaUkupno = 0
            End If
        End Set
    End Property

    '------------------------
    ' e-Racuni
    '---------------------
    Private _eRacuniRacuni As Byte
    ''' <summary>
    ''' Byte-backed flags for e-invoicing, each starting at 0 so it reads False. Only 1 reads True,
    ''' and each setter notifies.
    ''' </summary>
    Public Property eRacuniRacuni() As Boolean
        Get
            If _eRacuniRacuni = 1 Then Return True Else Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _eRacuniRacuni = 1
            Else
                _eRacuniRacuni = 0
            End If
            NotifyPropertyChanged("eRacuniRacuni")
        End Set
    End Property

    Private _eRacuniEANArtikli As Byte
    Public Property eRacuniEANArtikli() As Boolean
        Get
            If _eRacuniEANArtikli = 1 Then Return True Else Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _eRacuniEANArtikli = 1
            Else
                _eRacuniEANArtikli = 0
            End If
            NotifyPropertyChanged("eRacuniEANArtikli")
        End Set
    End Property

    Private _eRacuniEANUsluge As Byte
    Public Property eRacuniEANUsluge() As Boolean
        Get
            If _eRacuniEANUsluge = 1 Then Return True Else Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _eRacuniEANUsluge = 1
            Else
                _eRacuniEANUsluge = 0
            End If
            NotifyPropertyChanged("eRacuniEANUsluge")
        End Set
    End Property

    Private _eRacuniEANUslugeKolona As String = String.Empty
    ''' <summary>
    ''' It is declared without Public, but a Property in a class is Public by default in VB.
    ''' GetProperties therefore still returns it, and it is saved and loaded like the others.
    ''' </summary>
    Property eRacuniEANUslugeKolona() As String
        Get
            Return _eRacuniEANUslugeKolona
        End Get
        Set(ByVal Value As String)
            _eRacuniEANUslugeKolona = Value
            NotifyPropertyChanged("eRacuniEANUslugeKolona")
        End Set
    End Property

    Private _eRacuniEANArtikliKolona As String = String.Empty
    ''' <summary>
    ''' Empty by default and saved as plain text. Like the other eRacuni strings, its setter
    ''' notifies bindings.
    ''' </summary>
    Public Property eRacuniEANArtikliKolona() As String
        Get
            Return _eRacuniEANArtikliKolona
        End Get
        Set(ByVal Value As String)
            _eRacuniEANArtikliKolona = Value
            NotifyPropertyChanged("eRacuniEANArtikliKolona")
        End Set
    End Property

    Private _eRacuniAdresaRegistracijeTvrtke As String = String.Empty
    ''' <summary>
    ''' Saved as plain text. This class does not check the registration address it holds.
    ''' </summary>
    Public Property eRacuniAdresaRegistracijeTvrtke() As String
        Get
            Return _eRacuniAdresaRegistracijeTvrtke
        End Get
        Set(ByVal Value As String)
            _eRacuniAdresaRegistracijeTvrtke = Value
            NotifyPropertyChanged("eRacuniAdresaRegistracijeTvrtke")
        End Set
    End Property

    ' OPEN TEXT 

    Private _eRacuniInvoiceOpisPlacanja As String = "Plaćanje po računu"
    ''' <summary>
    ''' Default description text, saved and loaded verbatim like the other string options.
    ''' </summary>
    Public Property eRacuniInvoiceOpisPlacanja() As String
        Get
            Return _eRacuniInvoiceOpisPlacanja
        End Get
        Set(ByVal Value As String)
            _eRacuniInvoiceOpisPlacanja = Value
            NotifyPropertyChanged("eRacuniInvoiceOpisPlacanja")
        End Set
    End Property

    Private _eRacuniUser As String = String.Empty
    ''' <summary>
    ''' Unlike eRacuniPass, the user name has no special case in SpremiSettings and is written to
    ''' the XML as plain text.
    ''' </summary>
    Public Property eRacuniUser() As String
        Get
            Return _eRacuniUser
        End Get
        Set(ByVal Value As String)
            _eRacuniUser = Value
            NotifyPropertyChanged("eRacuniUser")
        End Set
    End Property

    ''' <summary>
    ''' Backing field for the password. Only the SpremiSettings and UcitajXmlOpcije branches keyed
    ''' on the name "eRacuniPass" treat it differently from other strings.
    ''' </summary>
    Private _eRacuniPass As String = String.Empty
    ''' <summary>
    ''' The value is held unencrypted in this property; only the saved XML holds the encrypted form.
    ''' </summary>
    Public Property eRacuniPass() As String
        Get
            Return _eRacuniPass
        End Get
        Set(ByVal Value As String)
            _eRacuniPass = Value
            NotifyPropertyChanged("eRacuniPass")
        End Set
    End Property
    '-------------------------------------------------------------------------------------
    ' Vlastiti DT za SERVIS

    ' EVENT
    Delegate Sub ServisDodatnoPromijenjenEventHandler()
    ''' <summary>
    ''' All eight Servis label setters raise this event, so one handler can refresh every label.
    ''' </summary>
    Event ServisDodatnoPromijenjen As ServisDodatnoPromijenjenEventHandler

    ''' <summary>
    ''' Default label. ServisNazivDT returns it with " : " appended, and a load replaces it through
    ''' the setter.
    ''' </summary>
    Private _ServisNaziv As String = "Naziv artikla"
    Public Property ServisNaziv() As String
        Get
            Return _ServisNaziv
        End Get
        Set(ByVal Value As String)
            _ServisNaziv = Value
            NotifyPropertyChanged("ServisNaziv")
            ' Raised after PropertyChanged on every set, even when the value is unchanged, and
            ' also for each label applied during a load.
            RaiseEvent ServisDodatnoPromijenjen()
        End Set
    End Property

    ''' <summary>
    ''' The remaining Servis labels follow the ServisNaziv pattern: store the value, then raise
    ''' PropertyChanged, then ServisDodatnoPromijenjen. A load that sets all eight therefore raises
    ''' the shared event eight times.
    ''' </summary>
    Private _ServisOpisKvara As String = "Opis kvara"
    Public Property ServisOpisKvara() As String
        Get
            Return _ServisOpisKvara
        End Get
        Set(ByVal Value As String)
            _ServisOpisKvara = Value
            NotifyPropertyChanged("ServisOpisKvara")
            RaiseEvent ServisDodatnoPromijenjen()
        End Set
    End Property

    Private _ServisKomentar As String = "Komentar"
    Public Property ServisKomentar() As String
        Get
            Return _ServisKomentar
        End Get
        Set(ByVal Value As String)
            _ServisKomentar = Value
            NotifyPropertyChanged("ServisKomentar")
            RaiseEvent ServisDodatnoPromijenjen()
        End Set
    End Property

    Private _ServisDodatno1 As String = "Dodatno 1"
    Public Property ServisDodatno1() As String
        Get
            Return _ServisDodatno1
        End Get
        Set(ByVal Value As String)
            _ServisDodatno1 = Value
            NotifyPropertyChanged("ServisDodatno1")
            RaiseEvent ServisDodatnoPromijenjen()
        End Set
    End Property

    Private _ServisDodatno2 As String = "Dodatno 2"
    Public Property ServisDodatno2() As String
        Get
            Return _ServisDodatno2
        End Get
        Set(ByVal Value As String)
            _ServisDodatno2 = Value
            NotifyPropertyChanged("ServisDodatno2")
            RaiseEvent ServisDodatnoPromijenjen()
        End Set
    End Property

    Private _ServisDodatno3 As String = "Dodatno 3"
    Public Property ServisDodatno3() As String
        Get
            Return _ServisDodatno3
        End Get
        Set(ByVal Value As String)
            _ServisDodatno3 = Value
            NotifyPropertyChanged("ServisDodatno3")
            RaiseEvent ServisDodatnoPromijenjen()
        End Set
    End Property

    Private _ServisDodatno4 As String = "Dodatno 4"
    Public Property ServisDodatno4() As String
        Get
            Return _ServisDodatno4
        End Get
        Set(ByVal Value As String)
            _ServisDodatno4 = Value
            NotifyPropertyChanged("ServisDodatno4")
            RaiseEvent ServisDodatnoPromijenjen()
        End Set
    End Property

    Private _ServisDodatno5 As String = "Dodatno 5"
    Public Property ServisDodatno5() As String
        Get
            Return _ServisDodatno5
        End Get
        Set(ByVal Value As String)
            _ServisDodatno5 = Value
            NotifyPropertyChanged("ServisDodatno5")
            RaiseEvent ServisDodatnoPromijenjen()
        End Set
    End Property

    ''' <summary>
    ''' The blank line before the property changes nothing. The field is still the backing store for
    ''' ServisDodatno6 and ServisDodatnoDT6.
    ''' </summary>
    Private _ServisDodatno6 As String = "Dodatno 6"

    Public Property ServisDodatno6() As String
        Get
            Return _ServisDodatno6
        End Get
        Set(ByVal Value As String)
            _ServisDodatno6 = Value
            NotifyPropertyChanged("ServisDodatno6")
            RaiseEvent ServisDodatnoPromijenjen()
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("Opcija")>
    ReadOnly Property ServisNazivDT As String
        Get
            ' Each DT label adds " : " to the stored text, so "Opis kvara" becomes "Opis kvara :
            ' ". These properties are read-only and are not saved.
            Return _ServisNaziv + " : "
        End Get
    End Property

    <System.ComponentModel.CategoryAttribute("Opcija")>
    ReadOnly Property ServisOpisKvaraDT As String
        Get
            Return _ServisOpisKvara + " : "
        End Get
    End Property

    <System.ComponentModel.CategoryAttribute("Opcija")>
    ReadOnly Property ServisKomentarDT As String
        Get
            Return _ServisKomentar + " : "
        End Get
    End Property

    <System.ComponentModel.CategoryAttribute("Opcija")>
    ReadOnly Property ServisDodatnoDT1 As String
        Get
            Return _ServisDodatno1 + " : "
        End Get
    End Property

    <System.ComponentModel.CategoryAttribute("Opcija")>
    ReadOnly Property ServisDodatnoDT2 As String
        Get
            Return _ServisDodatno2 + " : "
        End Get
    End Property

    <System.ComponentModel.CategoryAttribute("Opcija")>
    ReadOnly Property ServisDodatnoDT3 As String
        Get
            Return _ServisDodatno3 + " : "
        End Get
    End Property

    <System.ComponentModel.CategoryAttribute("Opcija")>
    ReadOnly Property ServisDodatnoDT4 As String
        Get
            Return _ServisDodatno4 + " : "
        End Get
    End Property

    <System.ComponentModel.CategoryAttribute("Opcija")>
    ReadOnly Property ServisDodatnoDT5 As String
        Get
            Return _ServisDodatno5 + " : "
        End Get
    End Property

    <System.ComponentModel.CategoryAttribute("Opcija")>
    ReadOnly Property ServisDodatnoDT6 As String
        Get
            Return _ServisDodatno6 + " : "
        End Get
    End Property

    '===============================================================================================================
    ' OPOMENA OPOMENA OPOMENA e-mail i pdf
    '===============================================================================================================
    '----------------------------
    Private _OpomenaNaslov As String = "OPOMENA"
    ''' <summary>
    ''' The Opomena texts are plain strings with defaults and no notification, saved and loaded by
    ''' property name.
    ''' </summary>
    Public Property OpomenaNaslov() As String
        Get
            Return _OpomenaNaslov
        End Get
        Set(ByVal Value As String)
            _OpomenaNaslov = Value
        End Set
    End Property

    Private _OpomenaTekstPotpis As String = String.Empty
    Public Property OpomenaTekstPotpis() As String
        Get
            Return _OpomenaTekstPotpis
        End Get
        Set(ByVal Value As String)
            _OpomenaTekstPotpis = Value
        End Set
    End Property

    Private _OpomenaTekstPrije As String = String.Empty
    Public Property OpomenaTekstPrije() As String
        Get
            Return _OpomenaTekstPrije
        End Get
        Set(ByVal Value As String)
            _OpomenaTekstPrije = Value
        End Set
    End Property

    Private _OpomenaTekstPoslije As String = String.Empty
    Public Property OpomenaTekstPoslije() As String
        Get
            Return _OpomenaTekstPoslije
        End Get
        Set(ByVal Value As String)
            _OpomenaTekstPoslije = Value
        End Set
    End Property

    ''' <summary>
    ''' Byte-backed flag that starts at 0, so it reads False. It is tested with "= 0", so any
    ''' nonzero byte reads True.
    ''' </summary>
    Private _OpomenaPotpis As Byte = 0
    Public Property OpomenaPotpis() As Boolean
        Get
            If _OpomenaPotpis = 0 Then Return False Else Return True
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _OpomenaPotpis = 1
            Else
                _OpomenaPotpis = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' The mail subject has its own default, separate from OpomenaNaslov, so changing one does not
    ''' change the other.
    ''' </summary>
    Private _OpomenaMailNaslov As String = "OPOMENA"
    Public Property OpomenaMailNaslov() As String
        Get
            Return _OpomenaMailNaslov
        End Get
        Set(ByVal Value As String)
            _OpomenaMailNaslov = Value
        End Set
    End Property

    Private _OpomenaMailPoruka As String = String.Empty
    Public Property OpomenaMailPoruka() As String
        Get
            Return _OpomenaMailPoruka
        End Get
        Set(ByVal Value As String)
            _OpomenaMailPoruka = Value
        End Set
    End Property

    '===============================================================================================================
    '===============================================================================================================

    Private _OtpremnicaKolicinaDecimala As Byte = 2
    ''' <summary>
    ''' A Byte option for decimal places, default 2. It is independent of the Faktura and Ponuda
    ''' settings with similar names.
    ''' </summary>
    Public Property OtpremnicaKolicinaDecimala() As Byte
        Get
            Return _OtpremnicaKolicinaDecimala
        End Get
        Set(ByVal Value As Byte)
            _OtpremnicaKolicinaDecimala = Value
        End Set
    End Property

    Private _OtpremnicaCijenaDecimala As Byte = 2
    Public Property OtpremnicaCijenaDecimala() As Byte
        Get
            Return _OtpremnicaCijenaDecimala
        End Get
        Set(ByVal Value As Byte)
            _OtpremnicaCijenaDecimala = Value
        End Set
    End Property


    ''' <summary>
    ''' Starts at 1, so it reads True. The single-line If in the setter writes only 0 or 1.
    ''' </summary>
    Private _OtpremnicaArtikliRUC As Byte = 1
    Public Property OtpremnicaArtikliRUC() As Boolean
        Get
            If _OtpremnicaArtikliRUC = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value Then _OtpremnicaArtikliRUC = 1 Else _OtpremnicaArtikliRUC = 0
        End Set
    End Property

    ''' <summary>
    ''' A Byte option with default 2. There is no matching price-decimals option for this document
    ''' type in the class.
    ''' </summary>
    Private _NarudzbenicaKolicinaDecimala As Byte = 2
    Public Property NarudzbenicaKolicinaDecimala() As Byte
        Get
            Return _NarudzbenicaKolicinaDecimala
        End Get
        Set(ByVal Value As Byte)
            _NarudzbenicaKolicinaDecimala = Value
        End Set
    End Property

    ''' <summary>
    ''' A Byte option with default 2, saved as a number. PonudaCijenaDecimala below is the separate
    ''' price setting.
    ''' </summary>
    Private _PonudaKolicinaDecimala As Byte = 2
    Public Property PonudaKolicinaDecimala() As Byte
        Get
            Return _PonudaKolicinaDecimala
        End Get
        Set(ByVal Value As Byte)
            _PonudaKolicinaDecimala = Value
        End Set
    End Property

    Private _PonudaCijenaDecimala As Byte = 2
    Public Property PonudaCijenaDecimala() As Byte
        Get
            Return _PonudaCijenaDecimala
        End Get
        Set(ByVal Value As Byte)
            _PonudaCijenaDecimala = Value
        End Set
    End Property

    ''' <summary>
    ''' An Integer with no initializer, so it starts at 0. Its setter notifies bindings.
    ''' </summary>
    Private _PonudaVrijediDo As Integer
    Public Property PonudaVrijediDo() As Integer
        Get
            Return _PonudaVrijediDo
        End Get
        Set(ByVal Value As Integer)
            _PonudaVrijediDo = Value
            NotifyPropertyChanged("PonudaVrijediDo")
        End Set
    End Property

    ''' <summary>
    ''' An Integer field behind a Boolean property, so the XML holds "True" or "False". It defaults
    ''' to False, and only 1 reads True.
    ''' </summary>
    Private _PartnerIspisPDV_ID As Integer
    Public Property PartnerIspisPDV_ID() As Boolean
        Get
            If _PartnerIspisPDV_ID = 1 Then Return True Else Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _PartnerIspisPDV_ID = 1
            Else
                _PartnerIspisPDV_ID = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same as PartnerIspisPDV_ID: default False and no notification.
    ''' </summary>
    Private _PartnerIspisDodatno As Integer
    Public Property PartnerIspisDodatno() As Boolean
        Get
            If _PartnerIspisDodatno = 1 Then Return True Else Return False
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _PartnerIspisDodatno = 1
            Else
                _PartnerIspisDodatno = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' An Integer with default 1 and no Bool wrapper. Any number, not only 0 or 1, is saved and
    ''' loaded unchanged.
    ''' </summary>
    Private _PartnerIspisMBOIB As Integer = 1
    Public Property PartnerIspisMBOIB() As Integer
        Get
            Return _PartnerIspisMBOIB
        End Get
        Set(ByVal Value As Integer)
            _PartnerIspisMBOIB = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0. The Integer is what gets saved, and BlagajnickiZajednickoNumeriranjeBool shares
    ''' this field.
    ''' </summary>
    Private _BlagajnickiZajednickoNumeriranje As Integer
    Public Property BlagajnickiZajednickoNumeriranje() As Integer
        Get
            Return _BlagajnickiZajednickoNumeriranje
        End Get
        Set(ByVal Value As Integer)
            _BlagajnickiZajednickoNumeriranje = Value
        End Set
    End Property

    ''' <summary>
    ''' Any nonzero value reads as True. Only the Integer property is saved; this wrapper is
    ''' excluded by its attribute.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("Opcija")>
    Property BlagajnickiZajednickoNumeriranjeBool() As Boolean
        Get
            ' Any value except 0 reads as True.
            If _BlagajnickiZajednickoNumeriranje = 0 Then Return False Else Return True
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                _BlagajnickiZajednickoNumeriranje = 1
            Else
                _BlagajnickiZajednickoNumeriranje = 0
            End If
        End Set
    End Property

    Private _NazivTvrtke As String = String.Empty
    ''' <summary>
    ''' The READONLY category keeps the company name out of the settings XML, so this class neither
    ''' saves nor loads it.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("READONLY")>
    Public Property NazivTvrtke() As String
        Get
            Return _NazivTvrtke
        End Get
        Set(ByVal Value As String)
            _NazivTvrtke = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds one XML document from every savable property. With no file name it is written to the
    ''' database and StringOpcije is refreshed; with a file name it is written to that file. The
    ''' result is False while Ucitavam is True, when the database write reports failure, or when the
    ''' file write throws; otherwise it is True.
    ''' </summary>
    Public Function SpremiSettings(Optional ByVal _FileName As String = Nothing) As Boolean

        ' Saving is refused while Ucitavam is True, because a save started during loading would
        ' write a mix of old and new values. UcitajXmlOpcije does not set Ucitavam itself, so the
        ' caller must set it around a load.
        If _Ucitavam Then Return False

        ' GetProperties returns properties in no guaranteed order. This does not matter, because
        ' loading matches attributes by name.
        Dim properties = Me.GetType.GetProperties
        ' A fresh document is built on each call, so nothing from an earlier save carries over.
        Dim xmlDok As New System.Xml.XmlDocument
        ' LoadXml on this literal gives an empty root with no XML declaration. The loaders
        ' therefore take the first node as the root for XML that comes from here.
        xmlDok.LoadXml("<root></root>")

        Dim root = xmlDok.DocumentElement

        ' The resulting layout is <root><Opcije .../></root>, with one attribute per saved
        ' property. The loaders read the first child of the root.
        Dim opcije As Xml.XmlElement = xmlDok.CreateElement("Opcije")
        root.AppendChild(opcije)

        ' This variable is reassigned for each property, and a new attribute is created each time
        ' before it is filled.
        Dim element As Xml.XmlAttribute
        ' Used only in the Color branch to take the four channel values apart.
        Dim boja As Color


        ' The With block lets the loop call CreateAttribute on xmlDok through the leading dot.
        With xmlDok
            For Each x In properties
                ' Only writable properties with no attributes at all are saved. The
                ' CategoryAttribute marker keeps Ucitavam, NazivTvrtke, the ...Bool wrappers and
                ' the read-only DT and StringOpcije properties out of the XML. Adding any
                ' attribute to an option property stops it from being saved and loaded, and this
                ' filter must stay the same as the ones in UcitajXmlOpcije and
                ' provjeriDatotekaImaOpcije.
                If x IsNot Nothing AndAlso x.CanWrite AndAlso x.GetCustomAttributes(False).Length = 0 Then
                    ' The attribute name is the property name, which is the key that
                    ' UcitajXmlOpcije and provjeriDatotekaImaOpcije pass to GetProperty.
                    element = .CreateAttribute(x.Name)

                    ' The switch compares full type names as strings. A new property type that is
                    ' not listed falls to Case Else and is written with ToString.
                    Select Case x.PropertyType.ToString
                        Case "System.String"
                            ' The password is encrypted only when it is not empty. An empty
                            ' password leaves the attribute value empty, and loading then keeps
                            ' whatever the property already held. The Encoder key here must match
                            ' the one used in UcitajXmlOpcije, or the stored value cannot be
                            ' decrypted.
                            If x.Name = "eRacuniPass" Then
                                ' This reads the property, which holds plain text, so the
                                ' encryption is applied to the current unencrypted value.
                                If eRacuniPass.Length > 0 Then
                                    Dim enc As New Encoder("ENCODER_KEY_PLACEHOLDER")
                                    element.Value = enc.EnigmaEncrypt(eRacuniPass)
                                    ' Clearing the variable only drops this reference; a new
                                    ' Encoder is built on each save.
                                    enc = Nothing
                                End If
                            Else
                                ' Every other String option is written as is, with no escaping
                                ' beyond what XmlAttribute does itself.
                                element.Value = x.GetValue(Me, Nothing).ToString()
                            End If
                        Case "System.Boolean"
                            ' Boolean.ToString gives "True" or "False". The byte-backed and
                            ' integer-backed flags also land here, because their property type is
                            ' Boolean.
                            element.Value = x.GetValue(Me, Nothing).ToString()
                        Case "System.Byte"
                            ' Byte options are written as plain numbers. On load, CByte overflows
                            ' for values above 255, and that option is skipped.
                            element.Value = x.GetValue(Me, Nothing).ToString
                        Case "System.Int32"
                            ' Int32 values are written in plain digit form and read back with
                            ' CInt.
                            element.Value = x.GetValue(Me, Nothing).ToString
                        Case "System.Decimal"
                            ' OA currency is a 64-bit count of ten-thousandths, so 1250.5 is
                            ' written as 12505000. Values with more than four decimals are rounded
                            ' on save. Loading reverses this with Decimal.FromOACurrency.
                            element.Value = Decimal.ToOACurrency(CDec(x.GetValue(Me, Nothing))).ToString()
                        Case "System.Drawing.Color"
                            boja = CType(x.GetValue(Me, Nothing), Drawing.Color)
                            ' Written as A;R;G;B, so opaque red is "255;255;0;0". The loader
                            ' applies a colour only when exactly four parts are present.
                            element.Value = boja.A.ToString & ";" & boja.R.ToString & ";" & boja.G.ToString & ";" & boja.B.ToString
                        Case "System.Drawing.Font"
                            ' The font goes through FontDajFontString. The loader hands the same
                            ' text to Module1.FontUcitajFont, so the two must agree on the format.
                            element.Value = FontDajFontString(CType(x.GetValue(Me, Nothing), Font))
                        Case "System.DateTime"
                            ' ToBinary packs the DateTimeKind into the number, so the value must
                            ' be read back with DateTime.FromBinary, as the loader does.
                            element.Value = CDate(x.GetValue(Me, Nothing)).ToBinary.ToString
                        Case Else
                            element.Value = x.GetValue(Me, Nothing).ToString
                    End Select

                    ' Each property becomes one attribute on the single Opcije element. No child
                    ' elements are written.
                    opcije.Attributes.Append(element)
                End If
            Next

            ' In VB, comparing a string with = Nothing is also True for "", so an empty file name
            ' saves to the database as well.
            If _FileName = Nothing Then
                ' The database path saves through SpremiSettingsBaza, which uses the company from
                ' bOpcijeLokalno.IDTvrtke.
                Dim vrati As Boolean = SpremiSettingsBaza(xmlDok.OuterXml)
                ' StringOpcije follows the database copy. Saving to a file leaves it unchanged.
                _StringOpcije = xmlDok.OuterXml
                Return vrati
            Else
                Try
                    ' Save overwrites any existing file at that path. StringOpcije is not touched
                    ' on this path.
                    xmlDok.Save(_FileName)
                    Return True
                Catch ex As Exception
                    ' Any exception, such as a bad path or a denied write, becomes False with no
                    ' message. The file loader, by contrast, shows one.
                    Return False
                End Try

            End If
        End With
    End Function

    ''' <summary>
    ''' Writes the settings XML for the current company in a single transaction. It counts the
    ''' company's rows, then inserts or updates, then commits. The result is True only when exactly
    ''' one row was written.
    ''' </summary>
    Private Function SpremiSettingsBaza(ByVal xmlString As String) As Boolean
        ' Starts as Nothing, so the Catch can tell whether BeginTransaction was reached before it
        ' tries a rollback.
        Dim tran As SQLiteTransaction = Nothing
        ' Settings are stored as one row per company, keyed by bOpcijeLokalno.IDTvrtke. The same
        ' connection string is used for loading.
        Using conn As New SQLiteConnection(bOpcijeLokalno.ConnectionStringJezici)
            Try
                ' An Open failure goes straight to the Catch, where tran is still Nothing and only
                ' False is returned.
                conn.Open()
                tran = conn.BeginTransaction

                Dim sqlquery As String
                Dim command As SQLiteCommand

                ' The company ID is passed as a parameter, not concatenated into the SQL.
                sqlquery = "SELECT COUNT(*) FROM Opcije WHERE IDTvrtka = @IDTvrtka"
                command = New SQLiteCommand(sqlquery, conn)
                command.Parameters.AddWithValue("@IDTvrtka", bOpcijeLokalno.IDTvrtke)

                ' Within the transaction, the count decides between INSERT for a new company and
                ' UPDATE for an existing one.
                Dim ukupno As Object = command.ExecuteScalar()
                ' The COUNT result is checked for Nothing before it is turned into text.
                If ukupno IsNot Nothing Then
                    ' The count is compared as text. "0" leads to INSERT, and any other count,
                    ' such as "1" or "2", leads to UPDATE.
                    Select Case ukupno.ToString
                        Case "0"
                            ' The same command object is reused, so its @IDTvrtka parameter stays
                            ' in place and only @OpcijeString is added next.
                            command.CommandText = "INSERT INTO Opcije(IDTvrtka, OpcijeString) VALUES (@IDTvrtka, @OpcijeString)"
                        Case Else
                            command.CommandText = "UPDATE Opcije SET OpcijeString=@OpcijeString WHERE IDTvrtka=@IDTvrtka"
                    End Select

                    command.Parameters.AddWithValue("@OpcijeString", xmlString)

                    ' The result is True only when exactly one row changed. With several rows for
                    ' the same IDTvrtka, the UPDATE changes them all and gives False, but the
                    ' transaction is still committed.
                    SpremiSettingsBaza = (command.ExecuteNonQuery = 1)
                Else
                    SpremiSettingsBaza = False
                End If

                ' The commit runs whatever the row count was, so a False result can still mean
                ' that rows were written.
                tran.Commit()
            Catch ex As Exception
                ' Rolls back only when a transaction was started. The function then returns False.
                If tran IsNot Nothing Then tran.Rollback()
                Return False
            Finally
                ' Close runs on both the success and the error path, and the Using block then
                ' disposes the connection.
                conn.Close()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies the attributes of the first child under the XML root to matching properties through
    ''' their setters. Options that are absent stay as they are; nothing is reset to defaults first.
    ''' The result is True when at least one attribute was read without an exception.
    ''' </summary>
    Public Function UcitajXmlOpcije(ByVal xmlDok As Xml.XmlDocument) As Boolean
        ' Holds the parts of a Color attribute after the split. Other types do not use it.
        Dim niz As String() = Nothing

        Dim startElement As Xml.XmlNode
        ' For an XML declaration, InnerText is its text. Only this exact declaration is skipped;
        ' in every other case the first node is taken as the root. The start element is the first
        ' child of the root, which for output of SpremiSettings is the Opcije element.
        If xmlDok.ChildNodes.Item(0).InnerText = "version=""1.0"" standalone=""yes""" Then
            ' When the document starts with that declaration, the root is the second child node,
            ' and its first child is taken as the Opcije element.
            startElement = xmlDok.ChildNodes.Item(1).ChildNodes.Item(0)
        Else
            startElement = xmlDok.ChildNodes.Item(0).ChildNodes.Item(0)
        End If

        Dim propert As System.Reflection.PropertyInfo

        ' Options missing from the XML keep their current value, so options added later keep their
        ' field defaults when older settings are loaded. Attribute names are the property names,
        ' so renaming a property leaves its stored value unread.
        For Each x As Xml.XmlAttribute In startElement.Attributes
            Try
                ' GetProperty matches the name exactly, including case, so an attribute whose name
                ' differs only in letter case finds no property and is skipped.
                propert = Me.GetType.GetProperty(x.Name)
                ' This is the same filter SpremiSettings uses, so only attributes that could have
                ' been saved are applied. Attributes for attributed or read-only properties are
                ' ignored.
                If propert IsNot Nothing AndAlso propert.GetCustomAttributes(False).Length = 0 AndAlso propert.CanWrite Then
                    Select Case propert.PropertyType.ToString
                        Case "System.String"
                            If propert.Name = "eRacuniPass" Then
                                ' An empty attribute leaves the current password unchanged instead
                                ' of setting it to empty.
                                If x.Value.Length > 0 Then
                                    Dim enc As New Encoder("ENCODER_KEY_PLACEHOLDER")
                                    propert.SetValue(Me, enc.EnigmaDecrypt(x.Value), Nothing)
                                    enc = Nothing
                                End If
                            Else
                                ' Values go through the public setters, so PropertyChanged and
                                ' ServisDodatnoPromijenjen fire during a load, once for each
                                ' attribute.
                                propert.SetValue(Me, x.Value, Nothing)
                            End If
                        Case "System.Boolean"
                            ' CBool reads the "True"/"False" text that Boolean.ToString writes on
                            ' save.
                            propert.SetValue(Me, CBool(x.Value), Nothing)
                        Case "System.Byte"
                            ' CByte("2") gives 2. Text such as "True" or "abc" makes CByte throw,
                            ' and that option is skipped.
                            propert.SetValue(Me, CByte(x.Value), Nothing)
                        Case "System.Int32"
                            ' CInt turns the saved digits back into an Integer. If the text cannot
                            ' be converted, CInt throws and the option is skipped.
                            propert.SetValue(Me, CInt(x.Value), Nothing)
                        Case "System.Decimal"
                            ' FromOACurrency(12505000) gives 1250.5, reversing the ToOACurrency
                            ' step in SpremiSettings.
                            propert.SetValue(Me, Decimal.FromOACurrency(CLng(x.Value)), Nothing)
                        Case "System.Drawing.Color"
                            ' "255;255;0;0" splits into four parts. Any other number of parts
                            ' leaves the colour unchanged.
                            niz = x.Value.Split(";".ToCharArray)
                            If niz.Length = 4 Then
                                ' If a part is not numeric, CInt throws. FromArgb also throws when
                                ' a part is outside 0 to 255. Either way the outer Catch skips
                                ' this colour only.
                                Dim boja_a = CInt(niz(0))
                                Dim boja_r = CInt(niz(1))
                                Dim boja_g = CInt(niz(2))
                                Dim boja_b = CInt(niz(3))

                                ' Alpha comes first, matching the A;R;G;B order that
                                ' SpremiSettings writes.
                                propert.SetValue(Me, Color.FromArgb(boja_a, boja_r, boja_g, boja_b), Nothing)
                            End If
                        Case "System.Drawing.Font"
                            ' When FontUcitajFont gives back Nothing, the font property is left
                            ' unchanged.
                            Dim font As Font = Module1.FontUcitajFont(x.Value.ToString)
                            If font IsNot Nothing Then propert.SetValue(Me, font, Nothing)
                        Case "System.DateTime"
                            Try
                                ' A malformed date is ignored and the property keeps its previous
                                ' value.
                                propert.SetValue(Me, DateTime.FromBinary(CType(x.Value, Long)), Nothing)
                            Catch ex As Exception
                            End Try
                        Case Else
                            ' Types not listed here receive the raw string. If the property type
                            ' does not accept a string, SetValue throws and the per-attribute
                            ' Catch skips that option.
                            propert.SetValue(Me, x.Value, Nothing)
                    End Select
                End If
                ' This is set after any attribute that raised no exception, including one that
                ' names no property. So True means at least one attribute was read, not that every
                ' value was applied. Each attribute has its own Try, so one bad value only skips
                ' that option. For example, "300" for a Byte overflows CByte and is skipped.
                UcitajXmlOpcije = True
            Catch ex As Exception
            End Try
        Next
        ' StringOpcije is replaced only when at least one attribute was read. This applies to XML
        ' from a file as well as from the database.
        If UcitajXmlOpcije Then _StringOpcije = xmlDok.OuterXml
    End Function

    ''' <summary>
    ''' For Adresa "Main St" and AdresaKBR "12", this returns "Main St 12". An empty AdresaKBR
    ''' returns only the street.
    ''' </summary>
    Public Function DajPunuAdresu() As String
        ' Starts from the backing field _Adresa, so the result is exactly the stored street text.
        Dim vratiString As String
        vratiString = _Adresa

        ' Only the length is tested, so a suffix made only of spaces still adds a separator and
        ' those spaces.
        If _AdresaKBR.Length > 0 Then
            vratiString = vratiString & " " & AdresaKBR
        End If
        ' With both fields empty, the result is an empty string.
        Return vratiString
    End Function

    ''' <summary>
    ''' Reads the current company's settings XML from the database and applies it with
    ''' UcitajXmlOpcije. The result is False when there is no row, the value is empty, the query or
    ''' parse fails, or no attribute could be read. The XmlResolver is cleared before any XML is
    ''' parsed.
    ''' </summary>
    Public Function UcitajOpcije() As Boolean
        Dim xmlDok As New System.Xml.XmlDocument
        ' With no XmlResolver, DTDs or entities that the XML refers to outside itself are not
        ' fetched while parsing.
        xmlDok.XmlResolver = Nothing

        Using conn As New SQLiteConnection(bOpcijeLokalno.ConnectionStringJezici)
            Try
                conn.Open()
                ' If several rows exist for the company, only one of them is read.
                Dim command As New SQLiteCommand("SELECT OpcijeString FROM Opcije WHERE IDTvrtka = @IDTvrtka LIMIT 1", conn)
                command.Parameters.AddWithValue("@IDTvrtka", bOpcijeLokalno.IDTvrtke)
                ' ExecuteScalar gives the first column of the first row. The branches below use it
                ' to tell an empty result from XML text.
                Dim ukupno As Object = command.ExecuteScalar

                ' No row gives Nothing. A NULL column gives DBNull, whose ToString is empty, so
                ' the next branch returns False.
                If ukupno Is Nothing Then
                    Return False
                Else
                    If ukupno.ToString.Length > 0 Then
                        ' LoadXml throws on malformed text, and the Catch below turns that into
                        ' False.
                        xmlDok.LoadXml(ukupno.ToString)
                        ' This sets the implicit return variable. Its value decides below whether
                        ' UcitajXmlOpcije runs.
                        UcitajOpcije = True
                    Else
                        UcitajOpcije = False
                    End If
                End If

            Catch ex As Exception
                ' Any database or parse error ends the load here, before any option is applied.
                Return False
            End Try
        End Using

        ' The XML is parsed while the connection is open, but it is applied only after the
        ' connection closes. A parse error returns False before anything is applied.
        If UcitajOpcije Then UcitajOpcije = UcitajXmlOpcije(xmlDok)
    End Function

    ''' <summary>
    ''' Loads settings from an XML file and applies them. It first checks that the file names at
    ''' least one savable property. Every failure is shown to the user in a message box and gives
    ''' False.
    ''' </summary>
    Public Function UcitajOpcijeFile(ByVal file_name As String) As Boolean
        Try
            Dim doc As New System.Xml.XmlDocument
            doc.XmlResolver = Nothing
            ' Load throws for a missing file or invalid XML, and the Catch below reports it.
            doc.Load(file_name)

            ' The file must name at least one savable property, or it is not treated as an options
            ' file. The thrown exception reaches the message box below.
            If provjeriDatotekaImaOpcije(doc) Then
                ' The result is whatever UcitajXmlOpcije reports for this document.
                UcitajOpcijeFile = UcitajXmlOpcije(doc)
            Else
                ' Throwing here sends this case through the same message box as the other
                ' failures.
                Throw New Exception("Datoteka ne sadrži potrebne podatke.")
            End If

        Catch ex As Exception
            ' On any error, including a missing file or invalid XML, the function keeps its
            ' default return of False.
            MsgBox("Došlo je do greške kod učitavanja opcija iz datoteke !!!" & vbNewLine & "Opis greške :" & ex.Message, MsgBoxStyle.Critical, "Greška")
        End Try
    End Function

    ''' <summary>
    ''' Returns True as soon as one attribute of the start element names a savable property, and
    ''' False when none does. It uses the same start element and filter as UcitajXmlOpcije, so a
    ''' file that passes here has something that can load.
    ''' </summary>
    Public Function provjeriDatotekaImaOpcije(ByVal xmlDok As Xml.XmlDocument) As Boolean
        ' Finds the start element the same way UcitajXmlOpcije does. An exception thrown here
        ' propagates to the caller; UcitajOpcijeFile catches it.
        Dim startElement As Xml.XmlNode
        If xmlDok.ChildNodes.Item(0).InnerText = "version=""1.0"" standalone=""yes""" Then
            startElement = xmlDok.ChildNodes.Item(1).ChildNodes.Item(0)
        Else
            startElement = xmlDok.ChildNodes.Item(0).ChildNodes.Item(0)
        End If

        Dim propert As System.Reflection.PropertyInfo

        ' When no attribute passes the filter, the loop ends and the function returns its default,
        ' False.
        For Each x As Xml.XmlAttribute In startElement.Attributes
            Try
                ' An exception while looking up one attribute is swallowed, and the check moves on
                ' to the next attribute.
                propert = Me.GetType.GetProperty(x.Name)
                If propert IsNot Nothing AndAlso propert.GetCustomAttributes(False).Length = 0 AndAlso propert.CanWrite Then
                    Return True
                End If
            Catch ex As Exception
            End Try
        Next
    End Function

    ''' <summary>
    ''' Holds the XML last saved to the database or last loaded with at least one attribute read. It
    ''' is Nothing until one of these happens.
    ''' </summary>
    Private _StringOpcije As String
    ''' <summary>
    ''' Read-only and carrying the category attribute, it never goes into the saved XML, so saving
    ''' does not nest the previous XML inside itself.
    ''' </summary>
    <System.ComponentModel.CategoryAttribute("Opcija")>
    ReadOnly Property StringOpcije As String
        Get
            Return _StringOpcije
        End Get
    End Property

    ''' <summary>
    ''' bOpcijeTvrtka is assigned the new instance, so code that reads it sees the most recently
    ''' constructed OpcijeTvrtka.
    ''' </summary>
    Public Sub New()
        ' Each new instance registers itself in bOpcijeTvrtka, replacing any instance created
        ' earlier.
        bOpcijeTvrtka = Me
    End Sub

    ''' <summary>
    ''' This is the INotifyPropertyChanged event raised by NotifyPropertyChanged. Only setters that
    ''' call it notify listeners.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Public, so other code can raise a change notification for any name. With no subscribers,
    ''' RaiseEvent does nothing.
    ''' </summary>
    Public Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub

End Class
