Imports Outlook

''' <summary>
''' Adds two rows to the mail client's calendar, then reads it with a second connector.
''' </summary>
Module OutlookPrimjer

    Public Sub Pokreni()
        ' The writing connector is disposed at End Using before the second one is made, so the
        ' rows printed below are read through a new connector and not from this one's table.
        Using veza As New OutlookConnector()
            Dim prvi As DataRow = veza.Planer.NewRow
            prvi("Tekst") = "Sastanak s dobavljačem"
            prvi("Vrsta") = 1
            prvi("DatumOd") = Today.AddHours(9)
            prvi("DatumDo") = Today.AddHours(10)
            Dim drugi As DataRow = veza.Planer.NewRow
            drugi("Tekst") = "Rok za PDV"
            drugi("Vrsta") = 2
            drugi("DatumOd") = Today.AddDays(1).AddHours(12)
            drugi("DatumDo") = Today.AddDays(1).AddHours(13)
            Console.WriteLine("DodajRedove: " & veza.DodajRedove({prvi, drugi}))
        End Using

        ' A separate connector, built after the first is gone, lists the calendar with both added
        ' rows in its range: today and tomorrow.
        Using druga As New OutlookConnector()
            Console.WriteLine("Alive: " & druga.Alive)
            Ispisi(druga.Planer)
        End Using
    End Sub

End Module
