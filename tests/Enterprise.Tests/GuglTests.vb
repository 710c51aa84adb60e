Imports Google.GData.Calendar
Imports Google.GData.Extensions
Imports Gugl
Imports Xunit

''' <summary>
''' Each test publishes events through the calendar client library and then opens a GoogleConnector
''' over a date range, checking what lands in its Planer table. Rows are written back through
''' DodajRedove. A second connector then reads back what was written.
''' </summary>
Public Class GuglTests

    ' The stand-in keeps each user's calendar for the process, so each test has its own user.
    Private ReadOnly _Korisnik As String = "korisnik_" & Guid.NewGuid().ToString("N") & "@example.com"

    ''' <summary>
    ''' Publishes an event straight through the client library, with one or more time spans.
    ''' </summary>
    Private Function Objavi(ByVal naslov As String, ParamArray ByVal vremena As Date()) As EventEntry
        ' It logs in with the same user and password the connector gets later. The entry is
        ' therefore added to the calendar that the connector reads.
        Dim servis As New CalendarService("test")
        servis.setUserCredentials(_Korisnik, "lozinka")
        Dim feed As EventFeed = servis.Query(New EventQuery("test"))
        Dim dogadjaj As New EventEntry(naslov, naslov)
        ' Dates are taken in pairs, as start and end. Four dates give two spans, from elements 0
        ' and 1 and from elements 2 and 3. An odd count makes vremena(i + 1) run past the end and
        ' throw.
        For i As Integer = 0 To vremena.Length - 1 Step 2
            dogadjaj.Times.Add(New [When](vremena(i), vremena(i + 1)))
        Next
        feed.Entries.Add(dogadjaj)
        ' The test reads EventId and Status from the returned entry, so it must be the published
        ' one.
        feed.Publish()
        Return dogadjaj
    End Function

    ''' <summary>
    ''' NewRow takes the connector's own Planer columns but does not add the row to the table. Dates
    ''' are Object so that DBNull.Value can be passed.
    ''' </summary>
    Private Function Redak(ByVal planer As DataTable, ByVal tekst As String, ByVal od As Object, ByVal [do] As Object) As DataRow
        Dim r As DataRow = planer.NewRow
        r("Tekst") = tekst
        r("DatumOd") = od
        r("DatumDo") = [do]
        Return r
    End Function

    <Fact>
    Public Sub Novi_CitaDogadjajeURasponuSamoPrviTermin()
        ' Sastanak has two spans, on 10 and 12 January, and the row must carry only the first.
        ' Preko granice starts on 31 December but ends inside January, so overlapping the range
        ' start counts. Inventura falls in February and is left out.
        Dim sastanak As EventEntry = Objavi("Sastanak", #1/10/2026 9:00:00 AM#, #1/10/2026 10:00:00 AM#, #1/12/2026 9:00:00 AM#, #1/12/2026 10:00:00 AM#)
        Objavi("Inventura", #2/1/2026 8:00:00 AM#, #2/1/2026 4:00:00 PM#)
        Objavi("Preko granice", #12/31/2025 11:00:00 PM#, #1/1/2026 1:00:00 AM#)

        Using veza As New GoogleConnector(_Korisnik, "lozinka", #1/1/2026#, #1/31/2026#)
            Assert.True(veza.Alive)
            ' An empty filter with the sort "Tekst" orders rows by name, so the expected order
            ' does not depend on the order of publishing.
            Assert.Equal({"Preko granice", "Sastanak"}, veza.Planer.Select("", "Tekst").Select(Function(r) CStr(r("Tekst"))))
            Dim red As DataRow = veza.Planer.Select("Tekst = 'Sastanak'").Single()
            ' The ID column holds the event's EventId, which lets a row be traced back to its
            ' event.
            Assert.Equal(sastanak.EventId, red("ID"))
            Assert.Equal(#1/10/2026 9:00:00 AM#, red("DatumOd"))
            Assert.Equal(#1/10/2026 10:00:00 AM#, red("DatumDo"))
        End Using

        ' A range without events reads nothing, and the connector is not alive.
        Using prazno As New GoogleConnector(_Korisnik, "lozinka", #3/1/2026#, #3/31/2026#)
            ' Login succeeds here, so a false Alive comes from reading no events, not from a
            ' refused login.
            Assert.False(prazno.Alive)
            Assert.Equal(0, prazno.Planer.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Novi_OtkazaniDogadjajNijeUPlaneru()
        Objavi("Ostaje", #4/2/2026 9:00:00 AM#, #4/2/2026 10:00:00 AM#)
        Dim otkazan As EventEntry = Objavi("Otkazan", #4/3/2026 9:00:00 AM#, #4/3/2026 10:00:00 AM#)
        ' The connector compares this status URI when deciding which events to keep.
        Assert.Equal("http://schemas.google.com/g/2005#event.confirmed", otkazan.Status.Value)
        ' The status is changed on the entry already published, and the test expects the connector
        ' to skip it.
        otkazan.Status.Value = "http://schemas.google.com/g/2005#event.canceled"

        Using veza As New GoogleConnector(_Korisnik, "lozinka", #4/1/2026#, #4/30/2026#)
            Assert.Equal({"Ostaje"}, veza.Planer.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Tekst"))))
        End Using
    End Sub

    <Fact>
    Public Sub Novi_OdbijenaPrijava_NijeAliveIPlanerPrazan()
        ' An empty user name fails to log in, and the connector still gives an empty Planer rather
        ' than throwing.
        Using veza As New GoogleConnector(String.Empty, "lozinka", #1/1/2026#, #12/31/2026#)
            Assert.False(veza.Alive)
            Assert.Equal(0, veza.Planer.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DodajRedove_ObjavljujeDogadjajZaSvakiRedak()
        Using veza As New GoogleConnector(_Korisnik, "lozinka", #5/1/2026#, #5/31/2026#)
            ' The second row falls in July, outside the May range. The reread below therefore
            ' finds only the first, which shows that DodajRedove published it with its exact
            ' times.
            Assert.True(veza.DodajRedove({Redak(veza.Planer, "Servis vozila", #5/4/2026 8:00:00 AM#, #5/4/2026 9:30:00 AM#), Redak(veza.Planer, "Godišnji", #7/1/2026#, #7/15/2026#)}))
        End Using

        Using nova As New GoogleConnector(_Korisnik, "lozinka", #5/1/2026#, #5/31/2026#)
            Dim red As DataRow = nova.Planer.Rows.Cast(Of DataRow).Single()
            Assert.Equal("Servis vozila", red("Tekst"))
            Assert.Equal(#5/4/2026 8:00:00 AM#, red("DatumOd"))
            Assert.Equal(#5/4/2026 9:30:00 AM#, red("DatumDo"))
            ' The new row's ID is filled from the event created by publishing.
            Assert.False(String.IsNullOrEmpty(CStr(red("ID"))))
        End Using
    End Sub

    <Fact>
    Public Sub DodajRedove_RedakBezDatuma_NistaNeObjavljuje()
        Using veza As New GoogleConnector(_Korisnik, "lozinka", #1/1/2026#, #12/31/2026#)
            ' The dated June row is inside the range, yet the reread finds nothing. A row without
            ' dates makes the whole call return False and publish none of the rows.
            Assert.False(veza.DodajRedove({Redak(veza.Planer, "Ima datum", #6/1/2026#, #6/2/2026#), Redak(veza.Planer, "Bez datuma", DBNull.Value, DBNull.Value)}))
        End Using
        Using nova As New GoogleConnector(_Korisnik, "lozinka", #1/1/2026#, #12/31/2026#)
            Assert.Equal(0, nova.Planer.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Dispose_OslobadjaObjeTablice()
        Dim veza As New GoogleConnector(_Korisnik, "lozinka", #1/1/2026#, #12/31/2026#)
        ' Disposed handlers are hooked before Dispose, so the order asserted is the order in which
        ' the connector disposes its tables.
        Assert.Equal({"Planer", "Kontakti"}, Oslobodjene(veza, veza.Planer, veza.Kontakti))
    End Sub

End Class
