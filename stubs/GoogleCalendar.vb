' Stand-in for the Google Data client library (Google.GData.Calendar, Google.GData.Client,
' Google.GData.Extensions) and for the calendar service behind it, which can't be reached from
' here. It holds only the members GoogleConnector calls. The calendar keeps each user's events for
' the process. Sign-in is not rebuilt: any password is taken, but a query with an empty user name
' fails as a refused sign-in would.
Imports Google.GData.Client
Imports Google.GData.Extensions

Namespace Google.GData.Client

    Public Class AtomTextConstruct
        Public Property Text As String
    End Class

End Namespace

Namespace Google.GData.Extensions

    Public Class [When]

        Public Sub New(ByVal start As DateTime, ByVal [end] As DateTime)
            StartTime = start
            EndTime = [end]
        End Sub

        Public Property StartTime As DateTime
        Public Property EndTime As DateTime

    End Class

    Public Class EventStatus
        Public Property Value As String
    End Class

End Namespace

Namespace Google.GData.Calendar

    Public Class CalendarService

        Friend Const Potvrdjen As String = "http://schemas.google.com/g/2005#event.confirmed"
        Private Shared ReadOnly Kalendari As New Dictionary(Of String, List(Of EventEntry))
        Private _Korisnik As String = String.Empty

        Public Sub New(ByVal applicationName As String)
        End Sub

        Public Sub setUserCredentials(ByVal username As String, ByVal password As String)
            _Korisnik = If(username, String.Empty)
        End Sub

        ''' <summary>
        ''' The user's events whose time overlaps StartDate to EndDate; all of them when the dates
        ''' are unset.
        ''' </summary>
        Public Function Query(ByVal feedQuery As EventQuery) As EventFeed
            If _Korisnik.Length = 0 Then Throw New Security.Authentication.AuthenticationException("Invalid credentials")
            If Not Kalendari.ContainsKey(_Korisnik) Then Kalendari(_Korisnik) = New List(Of EventEntry)

            Dim feed As New EventFeed(Kalendari(_Korisnik))
            For Each dogadjaj As EventEntry In Kalendari(_Korisnik)
                If dogadjaj.Times.Exists(Function(t) (feedQuery.EndDate = DateTime.MinValue OrElse t.StartTime < feedQuery.EndDate) AndAlso (feedQuery.StartDate = DateTime.MinValue OrElse t.EndTime > feedQuery.StartDate)) Then
                    feed.Entries.Add(dogadjaj)
                End If
            Next
            Return feed
        End Function

    End Class

    Public Class EventQuery

        ' The feed's address is not needed: the stand-in serves one calendar per user.
        Public Sub New(ByVal baseUri As String)
        End Sub

        Public Property StartDate As DateTime
        Public Property EndDate As DateTime

    End Class

    Public Class EventFeed

        Private ReadOnly _Kalendar As List(Of EventEntry)

        Friend Sub New(ByVal kalendar As List(Of EventEntry))
            _Kalendar = kalendar
        End Sub

        Public ReadOnly Property Entries As New List(Of EventEntry)

        ''' <summary>
        ''' Stores the entries added to the feed, each with a new EventId and status confirmed.
        ''' </summary>
        Public Sub Publish()
            For Each dogadjaj As EventEntry In Entries
                If Not _Kalendar.Contains(dogadjaj) Then
                    dogadjaj.EventId = Guid.NewGuid().ToString("N")
                    dogadjaj.Status.Value = CalendarService.Potvrdjen
                    _Kalendar.Add(dogadjaj)
                End If
            Next
        End Sub

    End Class

    Public Class EventEntry

        ' Nothing reads an event's content back, so only the title is kept.
        Public Sub New(ByVal title As String, ByVal content As String)
            Me.Title.Text = title
        End Sub

        Public ReadOnly Property Title As New AtomTextConstruct
        Public ReadOnly Property Times As New List(Of [When])
        Public ReadOnly Property Status As New EventStatus
        Public Property EventId As String

    End Class

End Namespace
