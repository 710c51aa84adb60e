' Reads Google Calendar events within a date range into an in-memory table, and can push table
' rows back to the calendar as new events, using the Google Data API client. The constructor
' stores the credentials and the range, builds the tables, and then queries the calendar at once.
' As a result, Planer and Alive are already set when the caller gets the object. DodajRedove opens
' its own authenticated service, adds one event per row to the fetched feed, and publishes it.
' Dispose releases both tables.
Imports Google.GData.Calendar
Imports Google.GData.Client
Imports Google.GData.Extensions

Public Class GoogleConnector
    Implements IDisposable
    Private _Kontakti As DataTable
    Private _Planer As DataTable
    Private imaGoogle As Boolean
    Private _JePlaner As Boolean
    Private _DatumOd As DateTime
    Private _DatumDo As DateTime
    Private _CalendarUri As String = "http://www.google.com/calendar/feeds/default/private/full"
    Private _ContactsUri As String = "http://www.google.com/m8/feeds/"
    Private _UserName As String = String.Empty
    Private _Password As String = String.Empty
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Public Sub New(ByVal mUser As String, ByVal mPass As String, ByVal mDatumOd As DateTime, ByVal mDatumDo As DateTime, Optional ByVal mJePlaner As Boolean = True)
        ' Any exception raised during setup is caught here, so construction always returns an
        ' object. A failed calendar query shows up only as Alive being False.
        Try
            InicijalizirajTablice()
            _DatumOd = mDatumOd
            _DatumDo = mDatumDo
            _JePlaner = mJePlaner
            _UserName = mUser
            _Password = mPass
            Popuni()
        Catch ex As Exception

        End Try
    End Sub

    Private Function InicijalizirajTablice() As Byte
        ' Popuni writes to these column names and DodajRedove reads them, so a renamed column must
        ' also be changed in both methods.
        _Planer = New DataTable("Planer")
        With _Planer.Columns
            .Add("ID", GetType(String))
            .Add("DatumOd", GetType(DateTime))
            .Add("DatumDo", GetType(DateTime))
            .Add("Tekst", GetType(String))
        End With

        _Kontakti = New DataTable("Kontakti")


    End Function
    ''' <summary>
    ''' Each row needs Tekst, DatumOd and DatumDo, and Tekst serves as both the title and the
    ''' content. The method returns True only if every row converts and the single Publish succeeds.
    ''' Any exception, such as CDate given a DBNull date, returns False.
    ''' </summary>
    Public Function DodajRedove(ByVal redovi() As DataRow) As Boolean
        Try
            Dim service As New CalendarService("inFarkturiranje")
            Dim query As New EventQuery(_CalendarUri)
            service.setUserCredentials(_UserName, _Password)
            ' The feed is fetched first so that the new entries can be attached to it and sent in
            ' one Publish.
            Dim calendarFeed As EventFeed = service.Query(query)

            Dim entry As EventEntry
            For i As Integer = 0 To redovi.Length - 1
                'kreiranje nove stavke
                entry = New EventEntry(redovi(i).Item("Tekst").ToString, redovi(i).Item("Tekst").ToString)

                'definiranje vremena Eventa
                Dim eventStarttime As DateTime = CDate(redovi(i).Item("DatumOd"))
                Dim eventEndtime As DateTime = CDate(redovi(i).Item("DatumDo"))
                Dim eventTimeSpan As New [When](eventStarttime, eventEndtime)
                entry.Times.Add(eventTimeSpan)
                calendarFeed.Entries.Add(entry)

            Next
            'slanje na google
            calendarFeed.Publish()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Each event whose status isn't canceled yields at most one row. Exit For leaves the time loop
    ''' after the first row is added. For example, an event with three When spans gives one row,
    ''' from its first span.
    ''' </summary>
    Private Function Popuni() As Byte
        Try
            Dim service As New CalendarService("inFarkturiranje")
            Dim query As New EventQuery(_CalendarUri)

            service.setUserCredentials(_UserName, _Password)
            query.StartDate = _DatumOd
            query.EndDate = _DatumDo
            Dim calendarFeed As EventFeed = service.Query(query)

            If Not calendarFeed Is Nothing Then
                If calendarFeed.Entries.Count > 0 Then
                    Dim rwNovi As DataRow = Nothing
                    For Each entry As EventEntry In calendarFeed.Entries()
                        If entry.Times.Count > 0 Then
                            For Each vrijeme As [When] In entry.Times()
                                rwNovi = _Planer.NewRow
                                rwNovi.Item("ID") = entry.EventId
                                rwNovi.Item("DatumOd") = vrijeme.StartTime
                                rwNovi.Item("DatumDo") = vrijeme.EndTime
                                rwNovi.Item("Tekst") = entry.Title.Text
                                If entry.Status.Value <> "http://schemas.google.com/g/2005#event.canceled" Then
                                    If Not rwNovi.Item("Tekst").Equals(DBNull.Value) Then
                                        _Planer.Rows.Add(rwNovi)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    Next
                    ' This is set only when the feed has at least one entry. An empty feed leaves
                    ' Alive False, just as a failed query does.
                    imaGoogle = True
                End If
            End If
        Catch ex As Exception
            imaGoogle = False
        End Try
    End Function
    ''' <summary>
    ''' Reports the outcome of the single query made by the constructor. Nothing refreshes it
    ''' afterwards.
    ''' </summary>
    Public Property Alive() As Boolean
        Get
            Return imaGoogle
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Public Property Kontakti() As DataTable
        Get
            Return _Kontakti
        End Get
        Set(value As DataTable)

        End Set
    End Property

    Public Property Planer As DataTable
        Get
            Return _Planer
        End Get
        Set(value As DataTable)

        End Set
    End Property
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes every Dispose call after the first do nothing.
        If Not Me.disposedValue Then
            _Planer.Dispose()
            _Kontakti.Dispose()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
