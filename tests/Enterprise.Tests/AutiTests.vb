Imports System.IO
Imports System.Reflection
Imports Auti
Imports Xunit

''' <summary>
''' Drives the default instance of Form1, which the program starts and frmDodaj reads, through its
''' own handlers under Xvfb, against Auti.db and Baza.db made from the schema files in the data
''' folder.
''' </summary>
Public Class AutiTests
    Implements IDisposable

    ''' <summary>
    ''' Put is the folder both databases are made in; it is disposed in Dispose, after the form is
    ''' closed.
    ''' </summary>
    Private ReadOnly _Mapa As New ZadanaMapa()
    Private ReadOnly _Auti As String = Path.Combine(_Mapa.Put, "Auti.db")
    Private _Forma As Form1

    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so every test gets freshly made databases and
    ''' shows the form again.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(_Mapa.Put)
        ' Golf and Passat belong to partner 2, Clio to partner 1.
        Sql(_Auti, Shema("Auti.sql") & "INSERT INTO Auti(ID, Partner, Naziv, Marka, Godina) VALUES (1, 2, 'Golf', 'VW', 2010), (2, 1, 'Clio', 'Renault', 2015), (3, 2, 'Passat', 'VW', 2012);")
        ' Sorted by name, the partners are Auto Kuća (ID 2), Bravo (ID 3) and Zagorka (ID 1),
        ' which is the row order the tests pick by index.
        Sql(Path.Combine(_Mapa.Put, "Baza.db"), Shema("Baza.sql") & "INSERT INTO Partneri(ID, Naziv) VALUES (1, 'Zagorka'), (2, 'Auto Kuća'), (3, 'Bravo');")
        _Forma = Global.Auti.My.MyProject.Forms.Form1
        _Forma.Show()
        ' Waits until the vehicle binding has a filter, so the form has loaded and filtered
        ' vehicles for the first partner before any test reads the grids.
        CekajDok(Function() Not String.IsNullOrEmpty(_Forma.BindAuti.Filter))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Forma.Close()
        _Mapa.Dispose()
    End Sub

    Private Sub Pozovi(ByVal forma As Form, ByVal handler As String, ByVal e As EventArgs)
        ' Handlers are private instance methods, called by reflection with the form as sender; a
        ' renamed handler makes GetMethod return Nothing and Invoke throw.
        forma.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(forma, {forma, e})
    End Sub

    ''' <summary>
    ''' frmDodaj fills its fields after it is shown; the year is set last, from 1950 up.
    ''' </summary>
    Private Sub CekajPovezi(ByVal unos As frmDodaj)
        CekajDok(Function() unos.nmrGodina.Value > unos.nmrGodina.Minimum)
    End Sub

    Private Function Vozila() As String()
        ' Column 1 of the vehicle grid holds the name.
        Return _Forma.gridVozila.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray()
    End Function

    Private Function UBazi() As String
        ' Rows are joined in ID order as name/make/partner, so the seeded table reads
        ' "Golf/VW/2,Clio/Renault/1,Passat/VW/2".
        Return CStr(Vrijednost(_Auti, "SELECT group_concat(Naziv || '/' || Marka || '/' || Partner, ',') FROM (SELECT * FROM Auti ORDER BY ID)"))
    End Function

    Private Sub OznaciVozilo(ByVal naziv As String)
        For Each r As DataGridViewRow In _Forma.gridVozila.Rows
            ' Selects only the row with that name and clears all others.
            r.Selected = (CStr(r.Cells(1).Value) = naziv)
        Next
    End Sub

    <Fact>
    Public Sub Pocetak_PrviPartnerIMuSamoNjegovaVozila()
        Assert.Equal({"Auto Kuća", "Bravo", "Zagorka"}, _Forma.gridPartneri.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)))
        Assert.Equal("Auto Kuća", _Forma.gridPartneri.SelectedRows(0).Cells(1).Value)
        Assert.Equal({"Golf", "Passat"}, Vozila())

        ' Row 2 is Zagorka (ID 1), whose only vehicle is Clio; row 1 is Bravo (ID 3), with none.
        _Forma.gridPartneri.CurrentCell = _Forma.gridPartneri.Rows(2).Cells(1)
        Assert.Equal({"Clio"}, Vozila())
        _Forma.gridPartneri.CurrentCell = _Forma.gridPartneri.Rows(1).Cells(1)
        Assert.Empty(Vozila())
    End Sub

    <Fact>
    Public Sub NovoVozilo_DodajeSeOdabranomPartneru()
        ' Zagorka is partner 1, so the new vehicle must be stored with Partner 1.
        _Forma.gridPartneri.CurrentCell = _Forma.gridPartneri.Rows(2).Cells(1)
        Dim prazno As String = Nothing
        Dim godina As Decimal
        Dim datum As Date
        Dijalog(Sub() Pozovi(_Forma, "LinkLabel3_LinkClicked", New LinkLabelLinkClickedEventArgs(Nothing)),
                Sub(f)
                    Dim unos As frmDodaj = DirectCast(f, frmDodaj)
                    CekajPovezi(unos)
                    prazno = unos.txNaziv.Text & unos.txMarka.Text & unos.txRegistracija.Text
                    godina = unos.nmrGodina.Value
                    datum = unos.dtpDatumReg.Value
                    unos.txNaziv.Text = "Kangoo"
                    unos.txMarka.Text = "Renault"
                    unos.txRegistracija.Text = "ZG-123-AB"
                    unos.btnDodaj.PerformClick()
                End Sub)

        ' A new entry opens with empty texts, the current year and today's date.
        Assert.Equal(String.Empty, prazno)
        Assert.Equal(Now.Year, godina)
        Assert.Equal(Today, datum.Date)
        Assert.Equal({"Clio", "Kangoo"}, Vozila())
        ' Kangoo is appended as the fourth row, with partner 1 and make Renault.
        Assert.Equal("Golf/VW/2,Clio/Renault/1,Passat/VW/2,Kangoo/Renault/1", UBazi())
        Assert.Equal("ZG-123-AB", Vrijednost(_Auti, "SELECT Registracija FROM Auti WHERE Naziv = 'Kangoo'"))
    End Sub

    <Fact>
    Public Sub NovoVozilo_BezNazivaPokazujeGreskuINeDodaje()
        Dim greska As String = Nothing
        Dijalog(Sub() Pozovi(_Forma, "LinkLabel3_LinkClicked", New LinkLabelLinkClickedEventArgs(Nothing)),
                Sub(f)
                    Dim unos As frmDodaj = DirectCast(f, frmDodaj)
                    CekajPovezi(unos)
                    unos.txMarka.Text = "Fiat"
                    unos.btnDodaj.PerformClick()
                    ' Both error texts are joined, so an error on the make field would show after
                    ' the bar; only the name is flagged.
                    greska = unos.greskica.GetError(unos.txNaziv) & "|" & unos.greskica.GetError(unos.txMarka)
                    unos.Close()
                End Sub)

        Assert.Equal("Unesite naziv vozila !!!|", greska)
        Assert.Equal({"Golf", "Passat"}, Vozila())
        ' The refused add leaves the table at its three seeded rows.
        Assert.Equal(3L, Vrijednost(_Auti, "SELECT COUNT(*) FROM Auti"))
    End Sub

    <Fact>
    Public Sub NovoVozilo_BezPartneraZadrzavaMinusJedan()
        ' With no partners there is no selected one; the vehicle is saved with -1 and later
        ' changes are saved too.
        Sql(Path.Combine(_Mapa.Put, "Baza.db"), "DELETE FROM Partneri")
        ' Rebinds the form after the partners are deleted, so no partner is selected when the
        ' dialog opens.
        _Forma.Povezivanje()
        Dijalog(Sub() Pozovi(_Forma, "LinkLabel3_LinkClicked", New LinkLabelLinkClickedEventArgs(Nothing)),
                Sub(f)
                    Dim unos As frmDodaj = DirectCast(f, frmDodaj)
                    CekajPovezi(unos)
                    unos.txNaziv.Text = "Punto"
                    unos.txMarka.Text = "Fiat"
                    unos.btnDodaj.PerformClick()
                End Sub)

        Assert.Equal({"Punto"}, Vozila())
        Assert.Equal("Golf/VW/2,Clio/Renault/1,Passat/VW/2,Punto/Fiat/-1", UBazi())
        ' The form's Popunjavam flag must be back to False after the add.
        Assert.False(_Forma.Popunjavam)
    End Sub

    <Fact>
    Public Sub UrediOznaceno_SpremaPromjene()
        ' Passat is ID 3, partner 2.
        OznaciVozilo("Passat")
        Dim procitano As String = Nothing
        Dijalog(Sub() Pozovi(_Forma, "LinkLabel2_LinkClicked", New LinkLabelLinkClickedEventArgs(Nothing)),
                Sub(f)
                    Dim unos As frmDodaj = DirectCast(f, frmDodaj)
                    CekajPovezi(unos)
                    procitano = unos.txNaziv.Text & "/" & unos.txMarka.Text & "/" & unos.nmrGodina.Value & "/" & unos.btnDodaj.Text
                    unos.txNaziv.Text = "Passat Variant"
                    unos.nmrGodina.Value = 2013
                    unos.btnDodaj.PerformClick()
                End Sub)

        ' In edit mode the dialog is filled from the selected row and the button caption changes.
        Assert.Equal("Passat/VW/2012/Prihvati promijene", procitano)
        Assert.Equal({"Golf", "Passat Variant"}, Vozila())
        Assert.Equal("Golf/VW/2,Clio/Renault/1,Passat Variant/VW/2", UBazi())
        Assert.Equal(2013L, Vrijednost(_Auti, "SELECT Godina FROM Auti WHERE ID = 3"))
    End Sub

    <Fact>
    Public Sub BrisiOznacene_NakonPotvrde()
        OznaciVozilo("Golf")
        ' Answering No to the question leaves both the grid and the table unchanged.
        Poruke(DialogResult.No, Sub() Pozovi(_Forma, "LinkLabel1_LinkClicked", New LinkLabelLinkClickedEventArgs(Nothing)))
        Assert.Equal({"Golf", "Passat"}, Vozila())
        Assert.Equal(3L, Vrijednost(_Auti, "SELECT COUNT(*) FROM Auti"))

        ' Selects Golf and Passat, the two vehicles of Auto Kuća.
        For Each r As DataGridViewRow In _Forma.gridVozila.Rows
            r.Selected = True
        Next
        ' The Delete key goes through the grid's own handler; one question is asked for all
        ' selected rows, and Yes removes both, leaving only Clio.
        Dim pitanja As List(Of String) = Poruke(DialogResult.Yes, Sub() Pozovi(_Forma, "gridVozila_KeyDown", New KeyEventArgs(Keys.Delete)))
        Assert.Equal({"Obrisati vozila označena na popisu ???"}, pitanja)
        Assert.Empty(Vozila())
        Assert.Equal("Clio/Renault/1", UBazi())
    End Sub

End Class
