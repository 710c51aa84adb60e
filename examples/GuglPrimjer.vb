Imports Gugl

''' <summary>
''' Publishes two rows to a user's calendar, then reads a range that holds only the first.
''' </summary>
Module GuglPrimjer

    ''' <summary>
    ''' Both connectors are given the same user and the window from Today to Today plus seven days,
    ''' so the second row below, at day 30 to day 44, lies outside the window the reading connector
    ''' is opened with.
    ''' </summary>
    Public Sub Pokreni()
        Dim korisnik As String = "primjer@example.com"
        ' The Using block disposes the writing connector before the reading one is built, so the
        ' listing below comes from a new connector and not from the writer's own table.
        Using veza As New GoogleConnector(korisnik, "lozinka", Today, Today.AddDays(7))
            Dim prvi As DataRow = veza.Planer.NewRow
            prvi("Tekst") = "Servis vozila"
            prvi("DatumOd") = Today.AddDays(1).AddHours(8)
            prvi("DatumDo") = Today.AddDays(1).AddHours(10)
            Dim drugi As DataRow = veza.Planer.NewRow
            drugi("Tekst") = "Godišnji odmor"
            drugi("DatumOd") = Today.AddDays(30)
            drugi("DatumDo") = Today.AddDays(44)
            Console.WriteLine("DodajRedove: " & veza.DodajRedove({prvi, drugi}))
        End Using

        ' Same user, password and window as the writer.
        Using nova As New GoogleConnector(korisnik, "lozinka", Today, Today.AddDays(7))
            Console.WriteLine("Alive: " & nova.Alive)
            Ispisi(nova.Planer)
        End Using
    End Sub

End Module
