''' <summary>
''' Form for adding or editing one vehicle row of Form1.TablaAuti. The caller sets Redak (and Uredi
''' for editing) before showing it. On Shown, Povezi is queued to build autocomplete lists from
''' existing rows and, in edit mode, copy the row into the controls. The button runs Provjera,
''' writes the controls back into the same row, then either accepts the changes (edit) or appends
''' the row to the table (add) and closes.
''' </summary>
Public Class frmDodaj
    Private mUredi As Boolean
    Private mRedak As DataRow
    Private mPartner As Integer
    Private AutoNaziv As AutoCompleteStringCollection
    Private AutoMarka As AutoCompleteStringCollection

    Public Property Redak() As DataRow
        Get
            Redak = mRedak
        End Get
        Set(ByVal RedakVal As DataRow)
            mRedak = RedakVal
        End Set
    End Property

    Public Property Uredi() As Boolean
        Get
            Uredi = mUredi
        End Get
        Set(ByVal UrediVal As Boolean)
            mUredi = UrediVal
            ' Only the button caption depends on the mode; Povezi and btnDodaj_Click read mUredi
            ' again later.
            If mUredi Then
                btnDodaj.Text = "Prihvati promijene"
            Else
                btnDodaj.Text = "Dodaj"
            End If
        End Set
    End Property

    Public Property Partner() As Integer
        Get
            Partner = mPartner
        End Get
        Set(ByVal PartnerVal As Integer)
            mPartner = PartnerVal
        End Set
    End Property

    Private Sub frmDodaj_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' DoEvents lets the form paint first, and BeginInvoke queues Povezi on the message loop so
        ' the filling runs after Shown has returned.
        Application.DoEvents()
        Me.BeginInvoke(New PoveziDelegate(AddressOf Povezi))
    End Sub

    Delegate Sub PoveziDelegate()

    Private Sub Povezi()
        AutoNaziv = New System.Windows.Forms.AutoCompleteStringCollection
        AutoMarka = New System.Windows.Forms.AutoCompleteStringCollection

        If Form1.TablaAuti.Rows.Count > 0 Then
            Dim j As Integer = Form1.TablaAuti.Rows.Count - 1

            ' Contains keeps each value once, so rows with Marka "A", "A", "B" give two
            ' suggestions.
            For i As Integer = 0 To j
                If AutoNaziv.Contains(Form1.TablaAuti.Rows(i).Item("Naziv").ToString) = False Then
                    AutoNaziv.Add(Form1.TablaAuti.Rows(i).Item("Naziv").ToString)
                End If
                If AutoMarka.Contains(Form1.TablaAuti.Rows(i).Item("Marka").ToString) = False Then
                    AutoMarka.Add(Form1.TablaAuti.Rows(i).Item("Marka").ToString)
                End If
            Next
        End If

        txMarka.AutoCompleteCustomSource = AutoMarka
        txNaziv.AutoCompleteCustomSource = AutoNaziv
        ' Controls are filled from the row only when editing with a row set; otherwise the date
        ' defaults to today and the year to the current year.
        If mUredi And Not mRedak Is Nothing Then
            txNaziv.Text = mRedak("Naziv").ToString
            txMarka.Text = mRedak("Marka").ToString
            txBrojSasije.Text = mRedak("Sasija").ToString
            ' CDec needs a non-null Godina, and the value must lie within the NumericUpDown's
            ' Minimum and Maximum or the assignment throws.
            nmrGodina.Value = CDec(mRedak("Godina"))
            txRegistracija.Text = mRedak("Registracija").ToString
            ' A DateTimePicker cannot hold a null date, so a missing DatumReg shows today instead.
            If Not mRedak("DatumReg").Equals(DBNull.Value) Then
                dtpDatumReg.Value = CDate(mRedak("DatumReg"))
            Else
                dtpDatumReg.Value = Now()
            End If
            If Not mRedak("Napomena1").Equals(DBNull.Value) Then
                txNapomena.Text = mRedak("Napomena1").ToString
            End If
            If Not mRedak("Napomena2").Equals(DBNull.Value) Then
                txNapomena1.Text = mRedak("Napomena2").ToString
            End If
        Else
            dtpDatumReg.Value = Now()
            nmrGodina.Value = Now.Year
        End If
    End Sub

    Private Function Provjera() As Boolean
        Dim Ispravno As Boolean
        Ispravno = True
        ' Both fields are checked without returning early, so every missing field gets its
        ' ErrorProvider message at once; a filled field clears an earlier message.
        If txNaziv.TextLength = 0 Then
            greskica.SetError(txNaziv, "Unesite naziv vozila !!!")
            Ispravno = False
        Else
            greskica.SetError(txNaziv, String.Empty)
        End If
        If txMarka.TextLength = 0 Then
            greskica.SetError(txMarka, "Unesite marku vozila !!!")
            Ispravno = False
        Else
            greskica.SetError(txMarka, String.Empty)
        End If


        Return Ispravno
    End Function


    Private Sub btnDodaj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDodaj.Click
        If Not Provjera() Then Exit Sub
        ' BeginEdit and EndEdit group the writes into one edit, and an empty optional box stores
        ' DBNull rather than an empty string.
        mRedak.BeginEdit()
        mRedak("Naziv") = txNaziv.Text
        mRedak("Marka") = txMarka.Text
        If txBrojSasije.TextLength > 0 Then
            mRedak("Sasija") = txBrojSasije.Text
        Else
            mRedak("Sasija") = DBNull.Value
        End If
        mRedak("Godina") = Convert.ToInt32(nmrGodina.Value)
        ' The registration date is stored only with a registration number; without one, both
        ' columns become DBNull.
        If txRegistracija.TextLength > 0 Then
            mRedak("Registracija") = txRegistracija.Text
            mRedak("DatumReg") = dtpDatumReg.Value
        Else
            mRedak("Registracija") = DBNull.Value
            mRedak("DatumReg") = DBNull.Value
        End If
        If txNapomena.TextLength > 0 Then
            mRedak("Napomena1") = txNapomena.Text
        Else
            mRedak("Napomena1") = DBNull.Value
        End If
        If txNapomena1.TextLength > 0 Then
            mRedak("Napomena2") = txNapomena1.Text
        Else
            mRedak("Napomena2") = DBNull.Value
        End If
        mRedak.EndEdit()
        ' When editing, AcceptChanges marks the row Unchanged; when adding, the row is appended to
        ' Form1.TablaAuti.
        If mUredi Then
            mRedak.AcceptChanges()
        Else
            Form1.TablaAuti.Rows.Add(mRedak)
        End If
        Me.Close()
    End Sub
End Class
