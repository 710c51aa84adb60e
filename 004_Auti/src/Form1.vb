Imports System.Data.SQLite          ' Treba reference na: system.data.sqlite

Public Class Form1

    Dim m_PutDoBaze As String       ' Varijabla koja pokazuje na direktorij gdje je SQLite baza podataka
    Dim m_Popunjavam As Boolean ' Kad se pokrene sinkronizacija, popunjavam objekt = True, inace False

    ''' <summary>
    ''' This is the delegate type for the BeginInvoke call in Form1_Shown.
    ''' </summary>
    Public Delegate Sub PovezivanjeDelegate()

    ''' <summary>
    ''' Daje vrijednost koja govori da li se trenutno radi ili ne radi na popunjavanju objekata
    ''' </summary>
    Public Property Popunjavam As Boolean
        Get
            Return m_Popunjavam
        End Get
        Set(ByVal value As Boolean)
            m_Popunjavam = value
        End Set
    End Property

    ''' <summary>
    ''' Ucitavanje forme
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load


    End Sub

    ''' <summary>
    ''' Povezivanje s bazom i čitanje podataka
    ''' </summary>
    Public Sub Povezivanje()

        ' While this flag is True, TablaAuti_RowChanged writes nothing, so the rows added during
        ' loading are not inserted back into Auti.db.
        m_Popunjavam = True ' postavljamo da se trenutno izvršava ponovno ucitavanje podataka s baze

        ' Odredimo gdje se nalazi baza podataka
        m_PutDoBaze = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Drabera d.o.o.\DrabeRauriranje"

        Dim Redak As DataRow = Nothing    ' Jedan redak naše komande

        ' Popunjavanje tablice Auti
        TablaAuti.Rows.Clear()


        ' Prvo učitavam tablicu s vozilima
        Using cn As New SQLiteConnection("Data Source=" & String.Concat(m_PutDoBaze & "\Auti.db;Version=3;New=False;Compress=True;").Replace("\", "/"))
            Try
                cn.Open()
                ' CloseConnection closes cn when the reader is closed.
                Dim dr As SQLiteDataReader = New SQLiteCommand("SELECT ID, Partner, Naziv, Marka, Sasija, Registracija, Godina, Napomena1, Napomena2, DatumReg FROM Auti", cn).ExecuteReader(CommandBehavior.CloseConnection)
                While dr.Read
                    Redak = TablaAuti.NewRow
                    For i = 0 To dr.FieldCount - 1
                        ' Values are copied by column name, so every column selected must exist in
                        ' TablaAuti under the same name. An exception stops the reading and keeps
                        ' the rows loaded so far.
                        Redak(dr.GetName(i)) = dr(i)
                    Next
                    TablaAuti.Rows.Add(Redak)
                End While
                dr.Close()
                dr = Nothing


            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Using


        ' Popunjvanje tablice Partneri, zbog filtriranja tablice Auti
        TablaPartneri.Rows.Clear()

        ' Prvo učitavam tablicu s partnerima
        Using cn As New SQLiteConnection("Data Source=" & String.Concat(m_PutDoBaze & "\Baza.db;Version=3;New=False;Compress=True;").Replace("\", "/"))
            Try
                cn.Open()
                ' The partners are sorted by Naziv, so the alphabetically first partner becomes
                ' current after loading.
                Dim dr As SQLiteDataReader = New SQLiteCommand("SELECT ID, Naziv FROM Partneri ORDER BY Naziv", cn).ExecuteReader(CommandBehavior.CloseConnection)
                While dr.Read
                    Redak = TablaPartneri.NewRow
                    For i = 0 To dr.FieldCount - 1
                        Redak(dr.GetName(i)) = dr(i)
                    Next
                    TablaPartneri.Rows.Add(Redak)
                End While
                dr.Close()
                dr = Nothing


            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Using

        ' podešavamo širinu kolona kod tablice s partnerima
        gridPartneri.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        gridPartneri.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

        gridVozila.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        gridVozila.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

        ' potvrdjujem sve promjene na kod tablice vozila
        TablaAuti.AcceptChanges()

        ' kaze da je popunjavanje zavrseno !!!
        m_Popunjavam = False


        ' dogadjaj koji odredjuje da se vrsi filtriranje kod tablice s vozilima
        AddHandler BindPartneri.CurrentChanged, AddressOf BindPartneri_CurrentChanged

        ' inicijalizacija, prvi zapisa u tablici partneri postaje trenutni i gornja tablica se filtrira
        ' (Mono's grid does not make a row current by itself when the rows come after binding)
        If gridPartneri.CurrentRow Is Nothing AndAlso gridPartneri.Rows.Count > 0 Then gridPartneri.CurrentCell = gridPartneri.Rows(0).Cells(1)
        BindPartneri_CurrentChanged(New Object, New EventArgs)

    End Sub

    ''' <summary>
    ''' Forma je u potpunosti pokazana na ekranu, pokrecemo ucitavanje podataka
    ''' </summary>
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Application.DoEvents() ' Ovo je potrebno napraviti prije poziva Invoke

        ' BeginInvoke queues Povezivanje to run after Shown returns, so the form is already drawn
        ' while the data loads.
        Me.BeginInvoke(New PovezivanjeDelegate(AddressOf Povezivanje))

    End Sub

    ''' <summary>
    ''' Kada se promjeni trenutni red kod tablice priprema se odgovarajuca filtracija
    ''' </summary>
    Private Sub BindPartneri_CurrentChanged(sender As Object, e As EventArgs)

        If Not m_Popunjavam Then
            Application.DoEvents() ' Ovo je potrebno napraviti prije poziva Invoke

            Try
                ' CurrentRow is Nothing when no partner is current, for example when the list is
                ' empty. The catch then filters on -1, the same value used as the Partner default.
                ' (Under Mono the selection follows only after this event, so CurrentRow is read.)
                If Not gridPartneri.CurrentRow.IsNewRow Then
                    ' u binding obavljamo filtriranje po polju ID
                    BindAuti.Filter = "Partner = " & gridPartneri.CurrentRow.Cells(0).Value.ToString
                End If
            Catch ex As Exception
                ' u binding obavljamo filtriranje po polju ID
                BindAuti.Filter = "Partner = " & "-1"

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Dodaje vozilo u bazu
    ''' </summary>
    Private Function DodajAuto(redak As DataRow) As Boolean

        ' Dodajem vozilo u tablicu Auti.db
        Using cn As New SQLiteConnection("Data Source=" & String.Concat(m_PutDoBaze & "\Auti.db;Version=3;New=False;Compress=True;").Replace("\", "/"))
            Try
                cn.Open()

                Dim cmd As SQLiteCommand
                cmd = New SQLiteCommand("INSERT INTO Auti (ID, Partner, Naziv, Marka, Sasija, Registracija, Godina, Napomena1, Napomena2, DatumReg) VALUES (@ID, @Partner, @Naziv, @Marka, @Sasija, @Registracija, @Godina, @Napomena1, @Napomena2, @DatumReg)", cn)

                Dim saveParameters As SQLiteParameterCollection = cmd.Parameters

                saveParameters.AddWithValue("@ID", redak("ID"))
                saveParameters.AddWithValue("@Partner", redak("Partner"))
                saveParameters.AddWithValue("@Naziv", redak("Naziv"))
                saveParameters.AddWithValue("@Marka", redak("Marka"))
                saveParameters.AddWithValue("@Sasija", redak("Sasija"))
                saveParameters.AddWithValue("@Registracija", redak("Registracija"))
                saveParameters.AddWithValue("@Godina", redak("Godina"))
                saveParameters.AddWithValue("@Napomena1", redak("Napomena1"))
                saveParameters.AddWithValue("@Napomena2", redak("Napomena2"))
                saveParameters.AddWithValue("@DatumReg", redak("DatumReg"))

                ' The result is True only when exactly one row was affected. An ID that is not
                ' found leaves the default False, and the caller then rolls back.
                If cmd.ExecuteNonQuery() = 1 Then DodajAuto = True

            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            Finally
                cn.Close()
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Uredjuje vozilo u bazi
    ''' </summary>
    Private Function UrediAuto(redak As DataRow) As Boolean

        ' Editiramo vozilo u tablici Auti.db
        Using cn As New SQLiteConnection("Data Source=" & String.Concat(m_PutDoBaze & "\Auti.db;Version=3;New=False;Compress=True;").Replace("\", "/"))
            Try
                cn.Open()

                Dim cmd As SQLiteCommand
                ' The row is matched on ID. ID itself is never changed by this statement.
                cmd = New SQLiteCommand("UPDATE Auti SET Partner =@Partner, Naziv=@Naziv, Marka=@Marka, Sasija=@Sasija, Registracija=@Registracija, Godina=@Godina, Napomena1=@Napomena1, Napomena2=@Napomena2, DatumReg=@DatumReg WHERE ID = @ID", cn)

                Dim saveParameters As SQLiteParameterCollection = cmd.Parameters

                saveParameters.AddWithValue("@ID", redak("ID"))
                saveParameters.AddWithValue("@Partner", redak("Partner"))
                saveParameters.AddWithValue("@Naziv", redak("Naziv"))
                saveParameters.AddWithValue("@Marka", redak("Marka"))
                saveParameters.AddWithValue("@Sasija", redak("Sasija"))
                saveParameters.AddWithValue("@Registracija", redak("Registracija"))
                saveParameters.AddWithValue("@Godina", redak("Godina"))
                saveParameters.AddWithValue("@Napomena1", redak("Napomena1"))
                saveParameters.AddWithValue("@Napomena2", redak("Napomena2"))
                saveParameters.AddWithValue("@DatumReg", redak("DatumReg"))

                If cmd.ExecuteNonQuery() = 1 Then UrediAuto = True

            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            Finally
                cn.Close()
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Brise vozilo iz baze
    ''' </summary>
    Private Function BrisiAuto(redak As DataRow) As Boolean

        ' Brisem vozilo u tablice Auti.db
        Using cn As New SQLiteConnection("Data Source=" & String.Concat(m_PutDoBaze & "\Auti.db;Version=3;New=False;Compress=True;").Replace("\", "/"))
            Try
                cn.Open()

                Dim cmd As New SQLiteCommand("DELETE FROM Auti WHERE ID = @ID", cn)
                cmd.Parameters.AddWithValue("@ID", redak("ID"))

                If cmd.ExecuteNonQuery() = 1 Then BrisiAuto = True

            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            Finally
                cn.Close()
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Dogadjaj koji se pokrece kada se promjeni nesto u bazi vozila
    ''' </summary>
    Private Sub TablaAuti_RowChanged(sender As Object, e As DataRowChangeEventArgs) Handles TablaAuti.RowChanged, TablaAuti.RowDeleting

        ' promjene spremamo u bazu samo ako program trenutno ne popunjava objekte
        If Not m_Popunjavam Then

            ' Zabranjujem da se bilo sto izvrsava dok se ovo izvrsava !!!
            m_Popunjavam = True


            ' The flag set above keeps the AcceptChanges, RejectChanges and Partner assignment
            ' below from re-entering this handler and writing to the database a second time.
            Select Case e.Action
                Case DataRowAction.Change
                    ' DataRow-Change se pokreće kada se ažurira podatak u grid-u
                    If UrediAuto(e.Row) Then
                        ' Every change is accepted or rejected as soon as it happens, so only this
                        ' row is pending here. The table stays in step with the database.
                        TablaAuti.AcceptChanges()
                    Else
                        ' Returns the grid to the state last saved, so it does not show a change
                        ' the database refused.
                        TablaAuti.RejectChanges()
                    End If
                ' This case comes from RowDeleting, before the row is marked deleted, so BrisiAuto
                ' can still read its ID.
                Case DataRowAction.Delete
                    If BrisiAuto(e.Row) Then
                        TablaAuti.AcceptChanges()
                    Else
                        TablaAuti.RejectChanges()
                    End If
                Case DataRowAction.Add
                    ' DataRow-Add dogadjaj se pokrece tek nakon pritiska na OK button

                    ' Ako vozilu nije dodijeljen partner, uzimamo trenutno oznacenog partnera
                    If Not e.Row("Partner").Equals(DBNull.Value) AndAlso CInt(e.Row("Partner")) = -1 AndAlso gridPartneri.SelectedRows.Count > 0 Then
                        ' This assignment raises RowChanged again, but the flag is True, so it
                        ' does not become an UPDATE. MultiSelect is off on gridPartneri, so
                        ' SelectedRows(0) is the one selected partner, and Cells(0) is its hidden
                        ' ID column. With no partner selected the vehicle keeps -1.
                        e.Row("Partner") = gridPartneri.SelectedRows(0).Cells(0).Value
                    End If

                    If DodajAuto(e.Row) Then
                        TablaAuti.AcceptChanges()
                    Else
                        TablaAuti.RejectChanges()

                    End If

            End Select

            ' Nakon sto je program zavrsio s izvravanjem ove procedure postavljam flag da je moguce raditi unos 
            m_Popunjavam = False

        End If
    End Sub

    Private Sub gridVozila_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles gridVozila.DataError

        Dim Ima As Boolean

        ' Column 1 is Naziv, which does not allow DBNull. Cancelling keeps the focus in the cell
        ' until a value is entered or the edit is abandoned.
        If gridVozila.Rows(e.RowIndex).Cells(1).Value.Equals(DBNull.Value) Then
            gridVozila.Rows(e.RowIndex).Cells(1).ErrorText = "Unesite podatak ili pritisnite tipku ""ESC"" !!!"
            Ima = True
        End If

        ' Use this line of code to force focus not to leave the cell with invalid value
        If Ima Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Ulazi se u frmDodaj screen s flagom da unos ne ye editiranje
    ''' </summary>
    Private Sub LinkLabel3_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        With New frmDodaj
            .Uredi = False
            ' NewRow makes a detached row that already holds the column defaults. RowChanged with
            ' Add fires only once the row is added to the table.
            .Redak = TablaAuti.NewRow
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Ulazi se u frmDodaj screen s flagom da unos ima editiranje s postojećim podacima na redu i stupcima
    ''' </summary>
    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked

        ' Editing runs only when exactly one vehicle is selected.
        If gridVozila.RowCount > 0 AndAlso gridVozila.SelectedRows.Count = 1 Then
            With New frmDodaj
                ' The bound row itself is passed, so edits made in frmDodaj land in TablaAuti and
                ' go through RowChanged to UrediAuto.
                Dim iRow As DataRow = DirectCast(gridVozila.SelectedRows(0).DataBoundItem, DataRowView).Row

                .Uredi = True
                .Redak = iRow
                .ShowDialog()
            End With
        End If
    End Sub

    Private Sub gridVozila_KeyDown(sender As Object, e As KeyEventArgs) Handles gridVozila.KeyDown
        ' This reuses the delete link's handler. That handler ignores its sender and arguments.
        If e.KeyData = Keys.Delete Then LinkLabel1_LinkClicked(New Object, New LinkLabelLinkClickedEventArgs(Nothing))
    End Sub

    ''' <summary>
    ''' Brise se vozilo
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        If MessageBox.Show("Obrisati vozila označena na popisu ???", "Potvrda brisanja", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

            ' The loop goes backwards because each Remove shrinks the filtered grid and shifts the
            ' indices after it.
            For i = gridVozila.RowCount - 1 To 0 Step -1
                ' Each Remove raises RowDeleting, so every selected vehicle is deleted from the
                ' database separately.
                If gridVozila.Rows(i).Selected Then TablaAuti.Rows.Remove((DirectCast(gridVozila.Rows(i).DataBoundItem, DataRowView)).Row)
            Next

        End If
    End Sub
End Class
