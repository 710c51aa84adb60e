Imports System.Data.SQLite
Imports System.IO
Imports Tipovi

''' <summary>
''' Makes a data folder from the schema files, saves local and company options, then loads them in
''' new objects and prints them.
''' </summary>
Module TipoviPrimjer

    Public Sub Pokreni()
        Dim podatci As String = Path.Combine(Path.GetTempPath(), "tipovi_primjer")
        ' The folder is deleted first, so each run starts with new databases and the second set of
        ' objects can only read what this run saved.
        If Directory.Exists(podatci) Then Directory.Delete(podatci, True)
        Directory.CreateDirectory(podatci)
        ' Each pair names a database file to create in the folder and the schema script, taken
        ' from the program's own folder, that is run on it.
        For Each baza As String() In {New String() {"Jezici.sqlite", "Jezici.sql"}, New String() {"Baza.db", "Baza.sql"}}
            Using cn As New SQLiteConnection("Data Source=" & Path.Combine(podatci, baza(0)))
                cn.Open()
                Dim shema As New SQLiteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, baza(1))), cn)
                shema.ExecuteNonQuery()
            End Using
        Next

        Dim lokalno As New OpcijeLokalno(podatci, False, AppDomain.CurrentDomain.BaseDirectory)
        Dim tvrtka As New OpcijeTvrtka()
        lokalno.PIme = "Blagajna 1"
        lokalno.MrezaAutoOsvjezavanjeInterval = 2
        tvrtka.Adresa = "Ilica"
        tvrtka.AdresaKBR = "12"
        tvrtka.eRacuniPass = "tajna"
        Console.WriteLine("Spremljeno: " & lokalno.SpremiSettings() & ", " & tvrtka.SpremiSettings())

        ' New objects over the same folder, so the values printed below come from what was saved
        ' and not from the objects above.
        Dim novoLokalno As New OpcijeLokalno(podatci, False, AppDomain.CurrentDomain.BaseDirectory)
        Dim novaTvrtka As New OpcijeTvrtka()
        ' Company options are loaded by this explicit call, while the local options are printed
        ' straight after their constructor.
        novaTvrtka.UcitajOpcije()
        Console.WriteLine("PIme: " & novoLokalno.PIme)
        Console.WriteLine("MrezaAutoOsvjezavanjeInterval: " & novoLokalno.MrezaAutoOsvjezavanjeInterval)
        Console.WriteLine("Adresa: " & novaTvrtka.DajPunuAdresu())
        ' Printed after the round trip, so any difference from the value set above shows up here.
        Console.WriteLine("eRacuniPass: " & novaTvrtka.eRacuniPass)
        Console.WriteLine("ConnectionString: " & novoLokalno.ConnectionString)
    End Sub

End Module
