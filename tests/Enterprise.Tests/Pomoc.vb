Imports System.Data.SQLite
Imports System.IO
Imports Xunit

' The parts share process-wide state (the option globals, the stand-ins' calendars, the data folder
' under CommonApplicationData), so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Pomoc

    ''' <summary>
    ''' Runs radnja; each modal window it opens (a message box or a dialog) is handed to naDijalogu,
    ''' which must close it. A window naDijalogu fails on is closed and the failure is thrown after.
    ''' </summary>
    Public Sub Dijalog(ByVal radnja As Action, ByVal naDijalogu As Action(Of Form))
        Dim obradjeni As New List(Of Form)
        Dim greska As Exception = Nothing
        Using sat As New Windows.Forms.Timer With {.Interval = 300}
            AddHandler sat.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         If f.Modal AndAlso f.Visible AndAlso Not obradjeni.Contains(f) Then
                                             obradjeni.Add(f)
                                             Try
                                                 naDijalogu(f)
                                             Catch ex As Exception
                                                 If greska Is Nothing Then greska = ex
                                                 f.Close()
                                             End Try
                                         End If
                                     Next
                                 End Sub
            sat.Start()
            radnja()
        End Using
        If greska IsNot Nothing Then Throw New InvalidOperationException("A window could not be handled", greska)
    End Sub

    ''' <summary>
    ''' Runs radnja, answers every message box with odgovor and gives back their texts.
    ''' </summary>
    Public Function Poruke(ByVal odgovor As DialogResult, ByVal radnja As Action) As List(Of String)
        Dim tekstovi As New List(Of String)
        Dijalog(radnja, Sub(f)
                            tekstovi.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                            f.DialogResult = odgovor
                        End Sub)
        Return tekstovi
    End Function

    ''' <summary>
    ''' Disposes veza and gives back the names of the tables disposed with it.
    ''' </summary>
    Public Function Oslobodjene(ByVal veza As IDisposable, ParamArray ByVal tablice As DataTable()) As List(Of String)
        Dim imena As New List(Of String)
        For Each tablica As DataTable In tablice
            AddHandler tablica.Disposed, Sub(izvor, e) imena.Add(DirectCast(izvor, DataTable).TableName)
        Next
        veza.Dispose()
        Return imena
    End Function

    ''' <summary>
    ''' Handles the window messages until uvjet holds, ten seconds at most.
    ''' </summary>
    Public Sub CekajDok(ByVal uvjet As Func(Of Boolean))
        Dim kraj As Date = Now.AddSeconds(10)
        While Not uvjet() AndAlso Now < kraj
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Public Function NovaMapa() As String
        Dim mapa As String = Path.Combine(Path.GetTempPath(), "enterprise_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(mapa)
        Return mapa
    End Function

    ''' <summary>
    ''' Runs SQL (a schema file's text or statements) against the SQLite file baza, with the values
    ''' as @p0, @p1 and so on.
    ''' </summary>
    Public Sub Sql(ByVal baza As String, ByVal naredbe As String, ParamArray ByVal vrijednosti As Object())
        Using cn As New SQLiteConnection("Data Source=" & baza)
            cn.Open()
            Using cmd As New SQLiteCommand(naredbe, cn)
                For i As Integer = 0 To vrijednosti.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, vrijednosti(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function Vrijednost(ByVal baza As String, ByVal upit As String) As Object
        Using cn As New SQLiteConnection("Data Source=" & baza)
            cn.Open()
            Using cmd As New SQLiteCommand(upit, cn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Function Shema(ByVal ime As String) As String
        Return File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ime))
    End Function

End Module

''' <summary>
''' The program's data folder under CommonApplicationData (/usr/share under Mono), empty for a test;
''' a folder that was there is put back on Dispose.
''' </summary>
Public Class ZadanaMapa
    Implements IDisposable

    Public ReadOnly Put As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Drabera d.o.o.", "DrabeRauriranje")
    Private ReadOnly _Sklonjena As String = Put & "_" & Guid.NewGuid().ToString("N")

    Public Sub New()
        If Directory.Exists(Put) Then Directory.Move(Put, _Sklonjena)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(Put) Then Directory.Delete(Put, True)
        If Directory.Exists(_Sklonjena) Then Directory.Move(_Sklonjena, Put)
    End Sub

End Class
