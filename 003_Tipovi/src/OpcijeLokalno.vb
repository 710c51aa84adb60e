Imports System.ComponentModel
Imports System.Reflection
''' <summary>
''' Holds machine-local settings together with the paths and connection strings derived from them.
''' Properties without custom attributes form the persisted set: SpremiSettings writes them as
''' attributes of one XML element, and UcitajXmlOpcije reads them back through their setters.
''' Properties marked with Category are skipped by both; these are the runtime values and the
''' Boolean views.
''' </summary>
Public Class OpcijeLokalno
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Network database directory. When it is empty, GenerirajConnectionString falls back to the
    ''' local data folder even on a network setup.
    ''' </summary>
    Private _MrezniDirektorij As String = String.Empty
    ''' <summary>
    ''' Switches like this one are kept as a Byte 0 or 1 and exposed as Boolean properties, so the
    ''' XML holds True or False text rather than the byte.
    ''' </summary>
    Private _MrezaAutoOsvjezavanje As Byte = 1
    ''' <summary>
    ''' Refresh interval. The setter raises anything below 5 up to 5, and that includes values
    ''' loaded from XML.
    ''' </summary>
    Private _MrezaAutoOsvjezavanjeInterval As Integer = 60
    Private _MrezaAutoOsvjezavanjeNotify As Byte = 1
    Private _MrezaAutoOsvjezavanjeNotifyZatvoriInterval As Integer = 0
    ''' <summary>
    ''' Getters differ. BACK and the DokumentiIspis flags read as true only for exactly 1, while the
    ''' Mreza flags read as true for any nonzero byte. The setters only ever store 0 or 1.
    ''' </summary>
    Private _BACK As Byte = 1
    Private _BazaBackPath As String = String.Empty
    Private _BazaBackFormat As Integer = 2
    Private _BackupPath As String = String.Empty
    Private _BackupIndex As Integer = 0
    Private _AutoBackupIndex As Integer = 0
    ''' <summary>
    ''' Integer flag whose Boolean view is ViseTvrtkiSinkroBool. Only this Integer form is
    ''' persisted, because the Bool view carries a Category attribute.
    ''' </summary>
    Private _ViseTvrtkiSinkro As Integer = 1
    Private _PIme As String = String.Empty
    Private _DokumentiIspisBrojKopijaPovezi As Byte = 1
    Private _DokumentiIspisBrojKopijaProgram As Byte = 1
    Private _DokumentiPDFIspisBrojStranice As Byte
    Private _IspisPOSPrinter As String = String.Empty
    Private _IspisPOSVrsta As Integer
    Private _IspisPOS As Byte
    ''' <summary>
    ''' Defaults to 40 characters per line, and the setter also maps 0 back to 40.
    ''' </summary>
    Private _IspisPosSirinaSlova As Integer = 40
    Private _IspisPosHrvatskaSlova As Byte
    Private _AutoKompleteLogin As String = String.Empty
    Private _ZadnjaObavijest As Integer = 1
    Private _SpremanjePdfPath As String = String.Empty
    Private _PartneriLogoPath As String = String.Empty
    Private _IzvodiPath As String = String.Empty
    Private _PocetniProzorPrikazan As Byte = 0
    Private _OdrzavanjeCount As Integer
    Private _ProvjeraZaNadogranje As Integer = 1
    Private _DatumZaOdrzavanje As Date = #09/21/2014#
    ''' <summary>
    ''' Set by the constructor and by the write-only JeMreza. It decides whether
    ''' GenerirajConnectionString, DajLogoPath and ProvijeriSliku use the network directory.
    ''' </summary>
    Private _JeMreza As Boolean
    ''' <summary>
    ''' Stays -1 until it is set.
    ''' </summary>
    Private _IDOperater As Integer = -1
    ''' <summary>
    ''' Stays -1 until the constructor sets IDTvrtke to 0. The firm ID selects the database
    ''' subfolder and the logo folder.
    ''' </summary>
    Private _IDTvrtke As Integer = -1
    ''' <summary>
    ''' True while settings are being applied from XML. During that time it blocks saving and blocks
    ''' connection-string regeneration in the IDTvrtke setter.
    ''' </summary>
    Private _Ucitavam As Boolean = False
    Private _DatabaseTvrtkaDirectory As String = String.Empty
    Private _DatabaseDirectory As String = String.Empty
    ''' <summary>
    ''' Points at Jezici.sqlite in the local data folder. Its OpcijeLokalno table stores the
    ''' serialized settings that UcitajOpcije and SpremiSettingsBaza use.
    ''' </summary>
    Private _LocalConnectionString As String = String.Empty
    Private _ConnectionString As String = String.Empty
    Private _ConnectionStringJezici As String = String.Empty
    Private _ConnectionStringLog As String = String.Empty
    Private _LocalDataFolder As String = String.Empty
    Private _ApplicationPath As String

    Public Property MrezniDirektorij As String
        Get
            Return _MrezniDirektorij
        End Get
        Set(value As String)
            _MrezniDirektorij = value
        End Set
    End Property
    ''' <summary>
    ''' Boolean view over the byte field, where any nonzero stored byte reads as True.
    ''' </summary>
    Public Property MrezaAutoOsvjezavanje As Boolean
        Get
            If _MrezaAutoOsvjezavanje = 0 Then Return False Else Return True
        End Get
        Set(value As Boolean)
            If value = True Then
                _MrezaAutoOsvjezavanje = 1
            Else
                _MrezaAutoOsvjezavanje = 0
            End If
        End Set
    End Property
    Public Property MrezaAutoOsvjezavanjeInterval As Integer
        Get
            Return _MrezaAutoOsvjezavanjeInterval
        End Get
        Set(value As Integer)
            ' For example, setting 3 or a negative value stores 5, while 60 is kept as is.
            If value >= 5 Then
                _MrezaAutoOsvjezavanjeInterval = value
            Else
                _MrezaAutoOsvjezavanjeInterval = 5
            End If
        End Set
    End Property
    Public Property MrezaAutoOsvjezavanjeNotify As Boolean
        Get
            If _MrezaAutoOsvjezavanjeNotify = 0 Then Return False Else Return True
        End Get
        Set(value As Boolean)
            If value = True Then
                _MrezaAutoOsvjezavanjeNotify = 1
            Else
                _MrezaAutoOsvjezavanjeNotify = 0
            End If
        End Set
    End Property
    Public Property MrezaAutoOsvjezavanjeNotifyZatvoriInterval As Integer
        Get
            Return _MrezaAutoOsvjezavanjeNotifyZatvoriInterval
        End Get
        Set(value As Integer)
            _MrezaAutoOsvjezavanjeNotifyZatvoriInterval = value
        End Set
    End Property
    ''' <summary>
    ''' Raises PropertyChanged so bound controls see the change. Setters without this call change
    ''' their value silently.
    ''' </summary>
    Public Property BazaBackPath As String
        Get
            Return _BazaBackPath
        End Get
        Set(value As String)
            _BazaBackPath = value
            NotifyPropertyChanged("BazaBackPath")
        End Set
    End Property
    Public Property BACK As Boolean
        Get
            If _BACK = 1 Then Return True Else Return False
        End Get
        Set(value As Boolean)
            If value = True Then
                _BACK = 1
            Else
                _BACK = 0
            End If
        End Set
    End Property
    Public Property BazaBackFormat As Integer
        Get
            Return _BazaBackFormat
        End Get
        Set(value As Integer)
            _BazaBackFormat = value
        End Set
    End Property

    Public Property BackupPath As String
        Get
            Return _BackupPath
        End Get
        Set(value As String)
            _BackupPath = value
        End Set
    End Property
    Public Property BackupIndex As Integer
        Get
            Return _BackupIndex
        End Get
        Set(value As Integer)
            _BackupIndex = value
        End Set
    End Property
    Public Property AutoBackupIndex As Integer
        Get
            Return _AutoBackupIndex
        End Get
        Set(value As Integer)
            _AutoBackupIndex = value
        End Set
    End Property
    Public Property ViseTvrtkiSinkro As Integer
        Get
            Return _ViseTvrtkiSinkro
        End Get
        Set(value As Integer)
            _ViseTvrtkiSinkro = value
        End Set
    End Property
    ''' <summary>
    ''' The Category attribute keeps this wrapper out of the XML. It writes through
    ''' ViseTvrtkiSinkro, so the persisted Integer always holds 0 or 1 when set from here.
    ''' </summary>
    <Category("Opcija")>
    Public Property ViseTvrtkiSinkroBool As Boolean
        Get
            If _ViseTvrtkiSinkro = 0 Then Return False Else Return True
        End Get
        Set(value As Boolean)
            If value = True Then
                ViseTvrtkiSinkro = 1
            Else
                ViseTvrtkiSinkro = 0
            End If
        End Set
    End Property
    Public Property PIme As String
        Get
            Return _PIme
        End Get
        Set(value As String)
            _PIme = value
        End Set
    End Property
    Public Property DokumentiIspisBrojKopijaPovezi As Boolean
        Get
            If _DokumentiIspisBrojKopijaPovezi = 1 Then Return True Else Return False
        End Get
        Set(value As Boolean)
            If value = True Then
                _DokumentiIspisBrojKopijaPovezi = 1
            Else
                _DokumentiIspisBrojKopijaPovezi = 0
            End If
            NotifyPropertyChanged("DokumentiIspisBrojKopijaPovezi")
        End Set
    End Property
    Public Property DokumentiIspisBrojKopijaProgram As Boolean
        Get
            If _DokumentiIspisBrojKopijaProgram = 1 Then Return True Else Return False
        End Get
        Set(value As Boolean)
            If value = True Then
                _DokumentiIspisBrojKopijaProgram = 1
            Else
                _DokumentiIspisBrojKopijaProgram = 0
            End If
            NotifyPropertyChanged("DokumentiIspisBrojKopijaProgram")
        End Set
    End Property
    Public Property DokumentiPDFIspisBrojStranice As Byte
        Get
            Return _DokumentiPDFIspisBrojStranice
        End Get
        Set(value As Byte)
            _DokumentiPDFIspisBrojStranice = value
            NotifyPropertyChanged("DokumentiPDFIspisBrojStranice")
        End Set
    End Property
    Public Property IspisPOSPrinter As String
        Get
            Return _IspisPOSPrinter
        End Get
        Set(value As String)
            _IspisPOSPrinter = value
        End Set
    End Property
    Public Property IspisPOSVrsta As Integer
        Get
            Return _IspisPOSVrsta
        End Get
        Set(value As Integer)
            _IspisPOSVrsta = value
        End Set
    End Property

    Public Property IspisPOS As Byte
        Get
            Return _IspisPOS
        End Get
        Set(value As Byte)
            _IspisPOS = value
            NotifyPropertyChanged("IspisPOS")
        End Set
    End Property
    Public Property IspisPosSirinaSlova As Integer
        Get
            Return _IspisPosSirinaSlova
        End Get
        Set(value As Integer)
            ' Zero is treated as not set and replaced with 40. A zero loaded from XML or entered
            ' by the user therefore never reaches the field.
            If value = 0 Then value = 40
            _IspisPosSirinaSlova = value
        End Set
    End Property
    Public Property IspisPosHrvatskaSlova As Byte
        Get
            Return _IspisPosHrvatskaSlova
        End Get
        Set(value As Byte)
            _IspisPosHrvatskaSlova = value
        End Set
    End Property


#Region "Ostale Neki "
    Public Property AutoKompleteLogin As String
        Get
            Return _AutoKompleteLogin
        End Get
        Set(value As String)
            _AutoKompleteLogin = value
        End Set
    End Property
    Public Property ZadnjaObavijest As Integer
        Get
            Return _ZadnjaObavijest
        End Get
        Set(value As Integer)
            _ZadnjaObavijest = value
            NotifyPropertyChanged("ZadnjaObavijest")
        End Set
    End Property
    Public Property SpremanjePdfPath As String
        Get
            Return _SpremanjePdfPath
        End Get
        Set(value As String)
            _SpremanjePdfPath = value
        End Set
    End Property
    Public Property PartneriLogoPath As String
        Get
            Return _PartneriLogoPath
        End Get
        Set(value As String)
            _PartneriLogoPath = value
        End Set
    End Property
    Public Property IzvodiPath As String
        Get
            Return _IzvodiPath
        End Get
        Set(value As String)
            _IzvodiPath = value
        End Set
    End Property
    Public Property PocetniProzorPrikazan As Byte
        Get
            Return _PocetniProzorPrikazan
        End Get
        Set(value As Byte)
            _PocetniProzorPrikazan = value
        End Set
    End Property
    Public Property OdrzavanjeCount As Integer
        Get
            Return _OdrzavanjeCount
        End Get
        Set(value As Integer)
            _OdrzavanjeCount = value
            ' Every change is saved straight away. SpremiSettings returns at once while Ucitavam
            ' is True, so loading this value from XML does not trigger a save.
            SpremiSettings()
        End Set
    End Property
    Public Property ProvjeraZaNadogranje As Integer
        Get
            Return _ProvjeraZaNadogranje
        End Get
        Set(value As Integer)
            _ProvjeraZaNadogranje = value
        End Set
    End Property
    ''' <summary>
    ''' Same wrapper pattern as ViseTvrtkiSinkroBool: it is not persisted, and it reads as true only
    ''' when the Integer is exactly 1.
    ''' </summary>
    <Category("Opcija")>
    Public Property ProvjeraZaNadogranjeBool As Boolean
        Get
            If _ProvjeraZaNadogranje = 1 Then Return True Else Return False
        End Get
        Set(value As Boolean)
            If value = True Then
                ProvjeraZaNadogranje = 1
            Else
                ProvjeraZaNadogranje = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read-only and marked, so neither saving nor loading touches it. It only returns the field's
    ''' initial value.
    ''' </summary>
    <Category("Opcija")>
    Public ReadOnly Property DatumZaOdrzavanje As Date
        Get
            Return _DatumZaOdrzavanje
        End Get
    End Property


#End Region


    ''' <summary>
    ''' When no POS printer is set, picks the generic text-only driver if it is installed. When a
    ''' printer is set but no longer installed, clears the name. The field is written directly, so
    ''' no PropertyChanged is raised, and errors appear in a message box instead of being thrown.
    ''' </summary>
    Public Function provjeriImePos() As Byte
        Try
            If IspisPOSPrinter.Length = 0 Then
                For i As Integer = 0 To Printing.PrinterSettings.InstalledPrinters.Count() - 1
                    If Printing.PrinterSettings.InstalledPrinters(i) = "Generic / Text Only" Then
                        _IspisPOSPrinter = "Generic / Text Only"
                        Exit For
                    End If
                Next
            Else
                ' Leaving as soon as the saved name is found keeps it unchanged. Falling out of
                ' the loop means that printer is no longer installed.
                For i As Integer = 0 To Printing.PrinterSettings.InstalledPrinters.Count() - 1
                    If Printing.PrinterSettings.InstalledPrinters(i) = _IspisPOSPrinter Then
                        Exit Function
                    End If
                Next
                _IspisPOSPrinter = String.Empty
            End If
        Catch ex As Exception
            MsgBox("Došlo je do greške kod provijere pisača !!!" & vbCrLf & "Poruka greške : " & ex.Message, MsgBoxStyle.Critical, "Sistemska greška")
        End Try

    End Function
    ''' <summary>
    ''' Reads the newest row, by highest ID, of OpcijeLokalno from the local database. A connection
    ''' or query failure, a missing row or an empty value all give False without any message. The
    ''' XML is parsed inside the Using block but applied only after the connection is closed.
    ''' </summary>
    Private Function UcitajOpcije() As Boolean
        Dim xmlDok As New Xml.XmlDocument
        Dim rezultat As Boolean
        Using Sqlite_cnL As New SQLite.SQLiteConnection(_LocalConnectionString)
            Try
                Sqlite_cnL.Open()
                Dim rez As Object = New SQLite.SQLiteCommand("SELECT Opcije FROM OpcijeLokalno ORDER BY ID DESC LIMIT 1", Sqlite_cnL).ExecuteScalar
                If rez Is Nothing Then
                    rezultat = False
                Else
                    If rez.ToString.Length > 0 Then
                        xmlDok.LoadXml(rez.ToString)
                        rezultat = True
                    Else
                        rezultat = False
                    End If
                End If
            Catch ex As Exception
                rezultat = False
            End Try
        End Using
        If rezultat Then
            ' Runs only when the XML parsed. The result then says whether any attribute was
            ' processed.
            rezultat = UcitajXmlOpcije(xmlDok)
        End If
        Return rezultat
    End Function
    ''' <summary>
    ''' Loads this class's settings from an XML file. It first checks that at least one attribute
    ''' matches a persisted property of this class, and rejects any other file with a message box.
    ''' On any error the function returns False.
    ''' </summary>
    Public Function UcitajOpcijeFile(ByVal file_name As String) As Boolean
        Try
            Dim xmlDok As New Xml.XmlDocument
            xmlDok.Load(file_name)
            If provjeriDatotekaImaOpcije(xmlDok) Then
                Return UcitajXmlOpcije(xmlDok)
            Else
                Throw New Exception("Datoteka ne sadrži potrebne podatke.")
            End If

        Catch ex As Exception
            MsgBox("Došlo je do greške kod učitavanja opcija iz datoteke !!!" & vbCrLf & "Opis greške :" & ex.Message, MsgBoxStyle.Critical, "Greška")
        End Try
    End Function
    ''' <summary>
    ''' Finds the settings element the same way UcitajXmlOpcije does. It returns True at the first
    ''' attribute whose name is a writable property of this class with no custom attributes, which
    ''' is the same filter used for saving and loading.
    ''' </summary>
    Private Function provjeriDatotekaImaOpcije(ByVal xmlDok As Xml.XmlDocument) As Boolean
        Dim nodeGlavni As Xml.XmlNode
        ' If the first node is an XML declaration with exactly this text, node 1 is taken as the
        ' root element; otherwise node 0 is. In both cases the first child of the root is the
        ' settings element.
        If xmlDok.ChildNodes.Item(0).InnerText = "version=""1.0"" standalone=""yes""" Then
            nodeGlavni = xmlDok.ChildNodes.Item(1).ChildNodes(0)
        Else
            nodeGlavni = xmlDok.ChildNodes.Item(0).ChildNodes(0)
        End If


        ' Reflection errors for a single attribute are swallowed, so the search goes on with the
        ' next attribute.
        For Each xmlProp As Xml.XmlAttribute In nodeGlavni.Attributes
            Dim propinfo As PropertyInfo

            Try
                propinfo = Me.GetType.GetProperty(xmlProp.Name)
                If propinfo IsNot Nothing AndAlso propinfo.GetCustomAttributes(False).Length = 0 AndAlso propinfo.CanWrite Then
                    Return True
                End If
            Catch ex As Exception

            End Try
        Next
    End Function
    ''' <summary>
    ''' Walks the attributes of the settings element and sets each matching property through its
    ''' setter, converting the text according to the property's type. Setter rules therefore apply,
    ''' such as the minimum interval of 5, the 0-to-40 mapping and PropertyChanged notifications.
    ''' </summary>
    Private Function UcitajXmlOpcije(ByVal xmlDok As Xml.XmlDocument) As Boolean
        Dim rezultat As Boolean
        ' Setters such as OdrzavanjeCount's save; Ucitavam keeps them from saving a half-loaded
        ' state.
        Dim staroUcitavam As Boolean = _Ucitavam
        _Ucitavam = True
        Dim nodeGlavni As Xml.XmlNode
        If xmlDok.ChildNodes.Item(0).InnerText = "version=""1.0"" standalone=""yes""" Then
            nodeGlavni = xmlDok.ChildNodes.Item(1).ChildNodes(0)
        Else
            nodeGlavni = xmlDok.ChildNodes.Item(0).ChildNodes(0)
        End If


        For Each xmlProp As Xml.XmlAttribute In nodeGlavni.Attributes
            Dim propinfo As PropertyInfo

            Try
                propinfo = Me.GetType.GetProperty(xmlProp.Name)
                ' Same filter as saving: properties with a Category attribute and read-only ones
                ' are ignored even if the file names them.
                If propinfo IsNot Nothing AndAlso propinfo.GetCustomAttributes(False).Length = 0 AndAlso propinfo.CanWrite Then
                    Dim propType As String = propinfo.PropertyType.ToString
                    Select Case propType
                        Case "System.String"
                            propinfo.SetValue(Me, xmlProp.Value, Nothing)
                        Case "System.Boolean"
                            ' Boolean properties were saved with ToString, so the text is True or
                            ' False, which CBool parses.
                            propinfo.SetValue(Me, CBool(xmlProp.Value), Nothing)
                        Case "System.Byte"
                            propinfo.SetValue(Me, CByte(xmlProp.Value), Nothing)
                        Case "System.Int32"
                            propinfo.SetValue(Me, CInt(xmlProp.Value), Nothing)
                        Case "System.Decimal"
                            ' Decimals are stored as OLE Automation currency, a Long scaled by
                            ' 10000. For example, 125000 becomes 12.5.
                            propinfo.SetValue(Me, Decimal.FromOACurrency(CLng(xmlProp.Value)), Nothing)
                        Case "System.Drawing.Color"
                            ' Expects A;R;G;B as written by SpremiSettings, for example
                            ' 255;10;20;30. Any other number of parts leaves the property
                            ' unchanged.
                            Dim dijelovi() As String = xmlProp.Value.Split(";".ToCharArray)
                            If dijelovi.Length <> 4 Then Exit Select
                            Dim alfa As Integer = CInt(dijelovi(0))
                            Dim crvena As Integer = CInt(dijelovi(1))
                            Dim zelena As Integer = CInt(dijelovi(2))
                            Dim plava As Integer = CInt(dijelovi(3))
                            propinfo.SetValue(Me, Color.FromArgb(alfa, crvena, zelena, plava), Nothing)
                        Case "System.Drawing.Font"
                            Dim vFont As Font
                            vFont = FontUcitajFont(xmlProp.Value.ToString)
                            ' A string the font helper cannot turn back into a font leaves the
                            ' current font in place.
                            If vFont Is Nothing Then Exit Select
                            propinfo.SetValue(Me, vFont, Nothing)
                        Case "System.DateTime"
                            Try
                                ' Dates travel as the Long produced by ToBinary. A bad value is
                                ' ignored here, so the remaining attributes still load.
                                propinfo.SetValue(Me, Date.FromBinary(CLng(xmlProp.Value)), Nothing)
                            Catch ex As Exception

                            End Try
                        Case Else
                            ' Any other property type gets the raw string. If that type does not
                            ' accept it, SetValue throws and the outer Catch skips that attribute.
                            propinfo.SetValue(Me, xmlProp.Value, Nothing)
                    End Select

                End If
                ' This is set after the If, so an attribute that matched no property still makes
                ' the result True.
                rezultat = True
            Catch ex As Exception

            End Try
        Next
        ' Restored even when individual attributes failed, because each failure is caught inside
        ' the loop.
        _Ucitavam = staroUcitavam
        Return rezultat
    End Function
    ''' <summary>
    ''' Serializes every writable property without custom attributes into attributes of an Opcije
    ''' element under root. Without a file name the XML goes into the local database; otherwise it
    ''' goes to that file. Nothing is saved while Ucitavam is True, and the result reports whether
    ''' the write succeeded.
    ''' </summary>
    Public Function SpremiSettings(Optional ByVal _FileName As String = Nothing) As Boolean
        If Ucitavam Then Exit Function
        Dim _Properties() As PropertyInfo = Me.GetType().GetProperties()
        Dim xmlDok As New Xml.XmlDocument
        xmlDok.LoadXml("<root></root>")

        Dim rootNode As Xml.XmlElement = xmlDok.DocumentElement
        Dim nodeGlavni As Xml.XmlElement = xmlDok.CreateElement("Opcije")
        rootNode.AppendChild(nodeGlavni)
        Dim vColor As Drawing.Color
        Dim xmlAttrb As Xml.XmlAttribute
        For Each proper As PropertyInfo In _Properties
            If proper IsNot Nothing AndAlso proper.CanWrite AndAlso proper.GetCustomAttributes(False).Length = 0 Then
                xmlAttrb = xmlDok.CreateAttribute(proper.Name)
                Select Case proper.PropertyType.ToString
                    Case "System.String"
                        ' String, Boolean, Byte and Int32 values are written with ToString, which
                        ' is the form UcitajXmlOpcije parses back.
                        xmlAttrb.Value = proper.GetValue(Me, Nothing).ToString
                    Case "System.Boolean"
                        xmlAttrb.Value = proper.GetValue(Me, Nothing).ToString
                    Case "System.Byte"
                        xmlAttrb.Value = proper.GetValue(Me, Nothing).ToString
                    Case "System.Int32"
                        xmlAttrb.Value = proper.GetValue(Me, Nothing).ToString
                    Case "System.Decimal"
                        ' For example, 12.5 is written as 125000, which FromOACurrency turns back
                        ' into 12.5 on load.
                        xmlAttrb.Value = Decimal.ToOACurrency(CDec(proper.GetValue(Me, Nothing))).ToString
                    Case "System.Drawing.Color"
                        vColor = proper.GetValue(Me, Nothing)
                        xmlAttrb.Value = vColor.A.ToString & ";" & vColor.R.ToString & ";" & vColor.G.ToString & ";" & vColor.B.ToString
                    Case "System.Drawing.Font"
                        xmlAttrb.Value = FontDajFontString(proper.GetValue(Me, Nothing))
                    Case "System.DateTime"
                        ' The Long from ToBinary is read back by Date.FromBinary in
                        ' UcitajXmlOpcije.
                        xmlAttrb.Value = CDate(proper.GetValue(Me, Nothing)).ToBinary.ToString
                    Case Else
                        xmlAttrb.Value = proper.GetValue(Me, Nothing).ToString
                End Select
                nodeGlavni.Attributes.Append(xmlAttrb)
            End If
        Next
        ' In Visual Basic an empty string also equals Nothing, so an empty name saves to the
        ' database as well.
        If _FileName = Nothing Then
            Return SpremiSettingsBaza(xmlDok.OuterXml)
        Else
            Try
                xmlDok.Save(_FileName)
                Return True
            Catch ex As Exception
                Return False
            End Try

        End If
        xmlDok = Nothing
    End Function

    ''' <summary>
    ''' Keeps the settings in the OpcijeLokalno table: it inserts when the table is empty and
    ''' otherwise updates the Opcije column, passing the XML as a parameter. The result is True only
    ''' when the statement changed at least one row, and errors give False.
    ''' </summary>
    Private Function SpremiSettingsBaza(ByVal xmlString As String) As Boolean

        Using connection As New SQLite.SQLiteConnection(LocalConnectionString)
            Try
                connection.Open()
                Dim Command As New Data.SQLite.SQLiteCommand("SELECT COUNT(*) FROM OpcijeLokalno ", connection)
                Dim rez As Object = Command.ExecuteScalar
                If rez IsNot Nothing Then
                    If rez.ToString = "0" Then
                        Command.CommandText = "INSERT INTO OpcijeLokalno(Opcije) VALUES (@OpcijeString)"
                    Else
                        Command.CommandText = "UPDATE OpcijeLokalno SET Opcije=@OpcijeString"
                    End If
                    Command.Parameters.AddWithValue("@OpcijeString", xmlString)
                    Dim ROW As Integer = Command.ExecuteNonQuery
                    If ROW > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            Finally
                connection.Close()
            End Try
        End Using
    End Function

    Public Function ProvijeraUserName(ByVal UserName As String) As Boolean
        ' These two names pass without any database lookup.
        If UserName = "Serviser" Or UserName = "master" Then Return True
        ' Looks up an active operator (Aktivan > 0) by the entered code in the firm database. A
        ' found row gives True; no row or NULL gives False; an error is shown and gives False.
        Using connection As New Data.SQLite.SQLiteConnection(_ConnectionString)
            Try
                connection.Open()
                Dim cmd As New Data.SQLite.SQLiteCommand("SELECT Ime FROM Operateri WHERE Aktivan >0 AND Sifra = @Sifra LIMIT 1", connection)
                cmd.Parameters.AddWithValue("@Sifra", UserName)
                Dim rez As Object = cmd.ExecuteScalar
                If rez Is Nothing OrElse rez.Equals(DBNull.Value) Then
                    Return False
                Else
                    Return True
                End If
            Catch ex As Exception
                MsgBox("Došlo je do greške kod prijave operatera !!!" & vbCrLf & "Opis greške :" & ex.Message, MsgBoxStyle.Critical, "Greška")
                Return False
            Finally
                connection.Close()
                connection.Dispose()
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns the operator's ID when the stored password, once decrypted, equals the entered one.
    ''' An unknown or inactive code, a wrong password or any error gives -1.
    ''' </summary>
    Public Function ProvijeraLozinka(ByVal UserName As String, ByVal lozinka As String) As Integer
        Using connection As New Data.SQLite.SQLiteConnection(_ConnectionString)
            Try
                connection.Open()
                Dim cmd As New Data.SQLite.SQLiteCommand("SELECT Lozinka, ID FROM Operateri WHERE Aktivan >0 AND Sifra = @Sifra", connection)
                cmd.Parameters.AddWithValue("@Sifra", UserName)
                ' SingleRow reads only the first matching operator. If several rows share a code,
                ' the one SQLite returns first decides the result.
                Dim ReadModul As Data.SQLite.SQLiteDataReader = cmd.ExecuteReader(Data.CommandBehavior.SingleRow)
                Dim rezultat As Integer
                If ReadModul.Read Then
                    Dim vEncoder As New Encoder("<LOZINKA_ENCODER_KEY>")
                    If vEncoder.EnigmaDecrypt(ReadModul("Lozinka").ToString) = lozinka Then
                        rezultat = CInt(ReadModul("ID"))
                    Else
                        rezultat = -1
                    End If
                Else
                    rezultat = -1
                End If
                ReadModul.Close()
                Return rezultat
            Catch ex As Exception
                MsgBox("Došlo je do greške kod prijave operatera !!!" & vbCrLf & "Opis greške :" & ex.Message, MsgBoxStyle.Critical, "Greška")
                Return -1
            Finally
                connection.Close()
                connection.Dispose()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Writes the persisted properties of this object, then the firm settings, then the operator
    ''' settings into one Opcije element in a file. It uses the same per-type format as
    ''' SpremiSettings, so UcitajOpcijeFileSVE can read the file back. If an attribute name is
    ''' already present, XmlAttributeCollection.Append drops the earlier attribute, so the later
    ''' object's value wins.
    ''' </summary>
    Public Function SpremiSettingsSVE(ByVal _FileName As String) As Boolean
        If Ucitavam Then Exit Function
        Dim _Properties() As PropertyInfo
        Dim izvor As Object = Nothing
        Dim xmlDok As New Xml.XmlDocument
        xmlDok.LoadXml("<root></root>")

        Dim rootNode As Xml.XmlElement = xmlDok.DocumentElement
        Dim nodeGlavni As Xml.XmlElement = xmlDok.CreateElement("Opcije")
        rootNode.AppendChild(nodeGlavni)
        Dim vColor As Drawing.Color
        Dim xmlAttrb As Xml.XmlAttribute
        For i As Integer = 1 To 3
            Select Case i
                Case 1
                    _Properties = Me.GetType().GetProperties()
                    izvor = Me
                Case 2
                    _Properties = bOpcijeTvrtka.GetType().GetProperties()
                    izvor = bOpcijeTvrtka
                Case 3
                    _Properties = bOpcijeOperater.GetType().GetProperties()
                    izvor = bOpcijeOperater
            End Select
            For Each proper As PropertyInfo In _Properties
                If proper IsNot Nothing AndAlso proper.CanWrite AndAlso proper.GetCustomAttributes(False).Length = 0 Then
                    xmlAttrb = xmlDok.CreateAttribute(proper.Name)
                    Select Case proper.PropertyType.ToString
                        Case "System.String"
                            ' The eRacuniPass value is written encrypted rather than in plain
                            ' text. When it is empty the attribute is still added, with an empty
                            ' value.
                            If proper.Name = "eRacuniPass" Then
                                If bOpcijeTvrtka.eRacuniPass.Length > 0 Then
                                    Dim venc As New Encoder("ENCODER_KEY_PLACEHOLDER")
                                    xmlAttrb.Value = venc.EnigmaEncrypt(bOpcijeTvrtka.eRacuniPass)
                                    venc = Nothing
                                End If
                            Else
                                xmlAttrb.Value = proper.GetValue(izvor, Nothing).ToString
                            End If

                        Case "System.Boolean"
                            xmlAttrb.Value = proper.GetValue(izvor, Nothing).ToString
                        Case "System.Byte"
                            xmlAttrb.Value = proper.GetValue(izvor, Nothing).ToString
                        Case "System.Int32"
                            xmlAttrb.Value = proper.GetValue(izvor, Nothing).ToString
                        Case "System.Decimal"
                            xmlAttrb.Value = Decimal.ToOACurrency(CDec(proper.GetValue(izvor, Nothing))).ToString
                        Case "System.Drawing.Color"
                            vColor = proper.GetValue(izvor, Nothing)
                            xmlAttrb.Value = vColor.A.ToString & ";" & vColor.R.ToString & ";" & vColor.G.ToString & ";" & vColor.B.ToString
                        Case "System.Drawing.Font"
                            xmlAttrb.Value = FontDajFontString(proper.GetValue(izvor, Nothing))
                        Case "System.DateTime"
                            xmlAttrb.Value = CDate(proper.GetValue(izvor, Nothing)).ToBinary.ToString()
                        Case Else
                            xmlAttrb.Value = proper.GetValue(izvor, Nothing).ToString
                    End Select
                    nodeGlavni.Attributes.Append(xmlAttrb)
                End If
            Next
        Next

        Try
            xmlDok.Save(_FileName)
            Return True
        Catch ex As Exception
            Return False
        End Try
        xmlDok = Nothing
    End Function
    ''' <summary>
    ''' Offers the same file to this object, then the operator settings, then the firm settings, and
    ''' each loads only attributes matching its own properties. The result is that of the last
    ''' object that found a match, and errors are shown in a message box.
    ''' </summary>
    Public Function UcitajOpcijeFileSVE(ByVal file_name As String) As Boolean
        Dim rezultat As Boolean
        Try
            Dim xmlDok As New Xml.XmlDocument
            xmlDok.Load(file_name)
            If provjeriDatotekaImaOpcije(xmlDok) Then
                rezultat = UcitajXmlOpcije(xmlDok)
            End If
            If bOpcijeOperater.provjeriDatotekaImaOpcije(xmlDok) Then
                rezultat = bOpcijeOperater.UcitajXmlOpcije(xmlDok)
            End If
            If bOpcijeTvrtka.provjeriDatotekaImaOpcije(xmlDok) Then
                rezultat = bOpcijeTvrtka.UcitajXmlOpcije(xmlDok)
            End If
        Catch ex As Exception
            MsgBox("Došlo je do greške kod učitavanja opcija iz datoteke !!!" & vbCrLf & "Opis greške :" & ex.Message, MsgBoxStyle.Critical, "Greška")
        End Try
        Return rezultat
    End Function
    ''' <summary>
    ''' Derives the database directories and the three connection strings from the network flag, the
    ''' network directory, the local data folder and the firm ID. For example, a local setup with
    ''' folder C:\Data and firm 3 gives DatabaseTvrtkaDirectory C:\Data/3 and Data
    ''' Source=C:/Data/3/Baza.db. With firm 0, C:\Data itself is used.
    ''' </summary>
    Public Function GenerirajConnectionString() As Byte
        If _JeMreza Then
            If _MrezniDirektorij.Length > 0 Then
                _DatabaseDirectory = _MrezniDirektorij
            Else
                _DatabaseDirectory = _LocalDataFolder
            End If
        Else
            _DatabaseDirectory = _LocalDataFolder
        End If
        If _IDTvrtke = 0 Then
            _DatabaseTvrtkaDirectory = _DatabaseDirectory
        Else
            _DatabaseTvrtkaDirectory = _DatabaseDirectory & "/" & _IDTvrtke.ToString
        End If
        _ConnectionString = "Data Source=" & _DatabaseTvrtkaDirectory & "/Baza.db;Version=3;New=False;Compress=True;"
        ' Backslashes become forward slashes throughout the string, so C:\Data/3 becomes
        ' C:/Data/3.
        _ConnectionString = _ConnectionString.Replace("\", "/")
        ' The Jezici and log databases sit in the base directory shared by all firms, not in the
        ' firm subfolder.
        _ConnectionStringJezici = "Data Source=" & _DatabaseDirectory & "/Jezici.sqlite;Version=3;New=False;Compress=True;"
        _ConnectionStringJezici = _ConnectionStringJezici.Replace("\", "/")

        _ConnectionStringLog = "Data Source=" & _DatabaseDirectory & "/FakturiranjeLog.db;Version=3;New=True;Compress=True;"
        _ConnectionStringLog = _ConnectionStringLog.Replace("\", "/")
    End Function

    ''' <summary>
    ''' Returns where a logo should be read from. On a network setup whose directory starts with a
    ''' slash or backslash, this is the local copy in LocalLogoFolder with the same file name;
    ''' otherwise it is the path as given. For example, a path ending in logo.png becomes
    ''' LocalLogoFolder/logo.png.
    ''' </summary>
    Public Function DajLogoPath(ByVal innPath As String) As String
        Dim vPath As String = String.Empty
        If _JeMreza Then
            If _MrezniDirektorij.StartsWith("/") Or _MrezniDirektorij.StartsWith("\") Then
                vPath = LocalLogoFolder & "/" & System.IO.Path.GetFileName(innPath)
            Else
                vPath = innPath
            End If
        Else
            vPath = innPath
        End If
        Return vPath
    End Function
    ''' <summary>
    ''' Keeps the local logo copy in step for the same case DajLogoPath redirects. It looks for the
    ''' file by name directly in the network directory and copies it when the local copy is missing
    ''' or its length differs. It returns True when the network file exists and False in every other
    ''' case.
    ''' </summary>
    Public Function ProvijeriSliku(ByVal innPath As String) As Boolean
        If _JeMreza AndAlso _MrezniDirektorij.Length > 0 AndAlso (_MrezniDirektorij.StartsWith("/") Or _MrezniDirektorij.StartsWith("\")) AndAlso innPath IsNot Nothing AndAlso innPath.Length > 0 Then
            If Not System.IO.Directory.Exists(LocalLogoFolder) Then
                System.IO.Directory.CreateDirectory(LocalLogoFolder)
            End If
            If System.IO.File.Exists(_MrezniDirektorij & "/" & System.IO.Path.GetFileName(innPath)) Then
                If System.IO.File.Exists(LocalLogoFolder & "/" & System.IO.Path.GetFileName(innPath)) Then
                    ' Only file lengths are compared, so a replaced logo of exactly the same size
                    ' is not copied again.
                    If FileLen(_MrezniDirektorij & "/" & System.IO.Path.GetFileName(innPath)) <> FileLen(LocalLogoFolder & "/" & System.IO.Path.GetFileName(innPath)) Then
                        System.IO.File.Copy(_MrezniDirektorij & "/" & System.IO.Path.GetFileName(innPath), LocalLogoFolder & "/" & System.IO.Path.GetFileName(innPath), True)
                    End If
                    Return True
                Else
                    System.IO.File.Copy(_MrezniDirektorij & "/" & System.IO.Path.GetFileName(innPath), LocalLogoFolder & "/" & System.IO.Path.GetFileName(innPath))
                    Return True
                End If
            End If

        End If
    End Function
    ''' <summary>
    ''' Write-only, and it changes only the flag. Connection strings stay as they were until
    ''' GenerirajConnectionString runs again.
    ''' </summary>
    <Category("READONLY")>
    Public WriteOnly Property JeMreza As Boolean
        Set(value As Boolean)
            _JeMreza = value
        End Set
    End Property
    <Category("READONLY")>
    Public Property IDOperater As Integer
        Get
            Return _IDOperater
        End Get
        Set(value As Integer)
            _IDOperater = value
        End Set
    End Property
    <Category("READONLY")>
    Public Property IDTvrtke As Integer
        Get
            Return _IDTvrtke
        End Get
        Set(value As Integer)
            _IDTvrtke = value
            ' During XML loading the strings are not rebuilt, and the constructor regenerates them
            ' afterwards.
            If _Ucitavam Then Exit Property
            GenerirajConnectionString()
        End Set
    End Property
    <Category("READONLY")>
    Public Property Ucitavam As Boolean
        Get
            Return _Ucitavam
        End Get
        Set(value As Boolean)
            _Ucitavam = value
        End Set
    End Property
    <Category("READONLY")>
    Public Property DatabaseTvrtkaDirectory As String
        Get
            Return _DatabaseTvrtkaDirectory
        End Get
        Set(value As String)
            _DatabaseTvrtkaDirectory = value
        End Set
    End Property
    <Category("READONLY")>
    Public Property DatabaseDirectory As String
        Get
            Return _DatabaseDirectory
        End Get
        Set(value As String)
            _DatabaseDirectory = value
        End Set
    End Property
    <Category("READONLY")>
    Public Property LocalConnectionString As String
        Get
            Return _LocalConnectionString
        End Get
        Set(value As String)
            _LocalConnectionString = value
        End Set
    End Property
    <Category("READONLY")>
    Public Property ConnectionString As String
        Get
            Return _ConnectionString
        End Get
        Set(value As String)
            _ConnectionString = value
        End Set
    End Property
    <Category("READONLY")>
    Public Property ConnectionStringJezici As String
        Get
            Return _ConnectionStringJezici
        End Get
        Set(value As String)
            _ConnectionStringJezici = value
        End Set
    End Property
    <Category("READONLY")>
    Public Property ConnectionStringLog As String
        Get
            Return _ConnectionStringLog
        End Get
        Set(value As String)
            _ConnectionStringLog = value
        End Set
    End Property
    <Category("READONLY")>
    Public Property LocalDataFolder As String
        Get
            Return _LocalDataFolder
        End Get
        Set(value As String)
            _LocalDataFolder = value
        End Set
    End Property
    ''' <summary>
    ''' For example, folder C:\Data with firm 3 gives C:\Data\Logo\3, so each firm has its own logo
    ''' folder.
    ''' </summary>
    <Category("READONLY")>
    Public ReadOnly Property LocalLogoFolder As String
        Get
            Return _LocalDataFolder & "\Logo\" & _IDTvrtke.ToString
        End Get
    End Property
    <Category("READONLY")>
    Public ReadOnly Property ApplicationPath As String
        Get
            Return _ApplicationPath
        End Get
    End Property

    ''' <summary>
    ''' Order matters here. The global bOpcijeLokalno is pointed at this object first, and the local
    ''' connection string must exist before UcitajOpcije reads the settings. IDTvrtke is set only
    ''' after loading, so the connection strings use the loaded network directory.
    ''' </summary>
    Public Sub New(ByVal inLocalDataFolder As String, ByVal inJeMreza As Boolean, ByVal inAplicationPath As String)
        bOpcijeLokalno = Me
        _ApplicationPath = inAplicationPath
        _JeMreza = inJeMreza
        _LocalDataFolder = inLocalDataFolder
        _LocalConnectionString = "Data Source=" & _LocalDataFolder & "\Jezici.sqlite;Version=3;New=False;Compress=True;"
        _LocalConnectionString = _LocalConnectionString.Replace("\", "/")
        UcitajOpcije()
        ' Ucitavam is False again at this point, so this setter already calls
        ' GenerirajConnectionString. The next line then runs it a second time with the same
        ' inputs.
        IDTvrtke = 0
        GenerirajConnectionString()
    End Sub
    ''' <summary>
    ''' Callers pass the property name as text, and it must match the property exactly for bindings
    ''' to update.
    ''' </summary>
    Public Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
End Class
