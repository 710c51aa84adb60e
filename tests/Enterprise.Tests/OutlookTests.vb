Imports Microsoft.Office.Interop.Outlook
Imports Outlook
Imports Xunit

''' <summary>
''' Each test works on the default calendar reached through the Outlook interop Application object
''' and checks OutlookConnector's Planer rows against it.
''' </summary>
Public Class OutlookTests

    ' The stand-in's calendar is shared by the whole process, so each test marks its own texts.
    Private ReadOnly _Oznaka As String = Guid.NewGuid().ToString("N")

    ''' <summary>
    ''' The filter on the per-test prefix hides rows from other tests. Sorting by Tekst makes the
    ''' order follow the suffix: 0, 1, 2 or a, b, c.
    ''' </summary>
    Private Function Moji(ByVal planer As DataTable) As DataRow()
        Return planer.Select("Tekst LIKE '" & _Oznaka & "%'", "Tekst")
    End Function

    ''' <summary>
    ''' The text gets the prefix so that Moji finds the row. DatumDo is always one hour after
    ''' DatumOd. Vrsta is Object so that DBNull.Value can be passed.
    ''' </summary>
    Private Function Redak(ByVal planer As DataTable, ByVal tekst As String, ByVal vrsta As Object, ByVal od As Date) As DataRow
        Dim r As DataRow = planer.NewRow
        r("Tekst") = _Oznaka & tekst
        r("Vrsta") = vrsta
        r("DatumOd") = od
        r("DatumDo") = od.AddHours(1)
        Return r
    End Function

    <Fact>
    Public Sub Novi_PuniPlanerIzKalendara()
        Dim kalendar As MAPIFolder = New Application().GetNamespace("MAPI").GetDefaultFolder(OlDefaultFolders.olFolderCalendar)
        ' Index i picks the importance, so Low, Normal and High are expected back as Vrsta 0, 1
        ' and 2.
        Dim vaznosti As OlImportance() = {OlImportance.olImportanceLow, OlImportance.olImportanceNormal, OlImportance.olImportanceHigh}
        Dim spremljeni As New List(Of AppointmentItem)
        For i As Integer = 0 To 2
            Dim sastanak As AppointmentItem = DirectCast(kalendar.Items.Add(), AppointmentItem)
            sastanak.Subject = _Oznaka & i
            sastanak.Importance = vaznosti(i)
            sastanak.Start = New Date(2026, 3, 1 + i, 9, 0, 0)
            sastanak.End = New Date(2026, 3, 1 + i, 10, 30, 0)
            sastanak.Save()
            spremljeni.Add(sastanak)
        Next

        Using veza As New OutlookConnector()
            Assert.True(veza.Alive)
            Dim redovi As DataRow() = Moji(veza.Planer)
            Assert.Equal(3, redovi.Length)
            For i As Integer = 0 To 2
                ' Because rows sort as prefix0, prefix1, prefix2, redovi(i) lines up with
                ' spremljeni(i).
                Assert.Equal(spremljeni(i).EntryID, redovi(i)("ID"))
                Assert.Equal(New Date(2026, 3, 1 + i, 9, 0, 0), redovi(i)("DatumOd"))
                Assert.Equal(New Date(2026, 3, 1 + i, 10, 30, 0), redovi(i)("DatumDo"))
                Assert.Equal(CByte(i), redovi(i)("Vrsta"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub DodajRedove_SpremaSastankeKojeNoviKonektorCita()
        Using veza As New OutlookConnector()
            Dim od As New Date(2026, 5, 4, 8, 0, 0)
            Assert.True(veza.DodajRedove({Redak(veza.Planer, "a", 1, od), Redak(veza.Planer, "b", 2, od.AddDays(1)), Redak(veza.Planer, "c", 0, od.AddDays(2))}))
        End Using

        Using druga As New OutlookConnector()
            Dim redovi As DataRow() = Moji(druga.Planer)
            Assert.Equal({_Oznaka & "a", _Oznaka & "b", _Oznaka & "c"}, redovi.Select(Function(r) CStr(r("Tekst"))))
            ' Vrsta is written as 1, 2, 0 and must come back in the same order, so it is not
            ' derived from position.
            Assert.Equal({CByte(1), CByte(2), CByte(0)}, redovi.Select(Function(r) CByte(r("Vrsta"))))
            ' Row b starts on 5 May at 8:00, so its end from AddHours(1) is 9:00.
            Assert.Equal(New Date(2026, 5, 5, 9, 0, 0), redovi(1)("DatumDo"))
            Assert.All(redovi, Sub(r) Assert.False(String.IsNullOrEmpty(CStr(r("ID")))))
        End Using
    End Sub

    <Fact>
    Public Sub DodajRedove_VrstaDBNull_JavljaGreskuIZadrzavaPrethodne()
        ' It starts as True, so a False afterwards proves that DodajRedove ran and returned.
        Dim rezultat As Boolean = True
        Using veza As New OutlookConnector()
            Dim redovi As DataRow() = {Redak(veza.Planer, "prvi", 1, Now), Redak(veza.Planer, "bez vrste", DBNull.Value, Now)}
            Dim javljeno As List(Of String) = Poruke(DialogResult.OK, Sub() rezultat = veza.DodajRedove(redovi))
            ' Exactly one message box reports the failed row.
            Assert.Single(javljeno)
        End Using
        Assert.False(rezultat)

        Using druga As New OutlookConnector()
            ' The row saved before the failing one stays in the calendar.
            Assert.Equal({_Oznaka & "prvi"}, Moji(druga.Planer).Select(Function(r) CStr(r("Tekst"))))
        End Using
    End Sub

    <Fact>
    Public Sub Dispose_OslobadjaObjeTablice()
        Dim veza As New OutlookConnector()
        ' The expected list gives the order in which Dispose releases the tables.
        Assert.Equal({"Planer", "Kontakti"}, Oslobodjene(veza, veza.Planer, veza.Kontakti))
    End Sub

End Class
