' Mirrors the default Outlook calendar into an in-memory DataTable and writes new appointments
' back into that calendar through Outlook interop. The constructor builds the Planer schema,
' starts Outlook and reads every calendar item into Planer; Alive then reports whether that
' startup succeeded. DodajRedove takes rows shaped like Planer's and saves each one as a new
' appointment, turning the Vrsta byte into an Outlook importance level. Dispose quits Outlook and
' disposes both tables, so callers must not use the tables the properties return after disposal.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices



Public Class OutlookConnector : Implements IDisposable

    Private _Kontakti As DataTable
    Private _Planer As DataTable

    Private _Outlook As Microsoft.Office.Interop.Outlook.Application
    Private imaOutlook As Boolean
    ''' <summary>
    ''' Popuni and DodajRedove reach these columns by name, so renaming one breaks both. Kontakti is
    ''' created with no columns.
    ''' </summary>
    Private Function InicijalizirajTablice() As Byte

        _Planer = New DataTable("Planer")

        With _Planer

            With .Columns

                .Add("ID", GetType(String))               '0  ID
                .Add("DatumOd", GetType(Date))   '1  
                .Add("DatumDo", GetType(Date))   '2  
                .Add("Tekst", GetType(String))            '3  
                .Add("Vrsta", GetType(Byte))              '4  
            End With

        End With

        _Kontakti = New DataTable("Kontakti")

    End Function

    Public Sub New(Optional ByVal JePlaner As Boolean = True)

        Try

            ' The tables are created before Outlook starts, so they exist even if startup fails
            ' and Dispose can still dispose them.
            InicijalizirajTablice()

            _Outlook = New Microsoft.Office.Interop.Outlook.Application()
            imaOutlook = True
            ' imaOutlook is already True here, but an exception while Popuni fetches the calendar
            ' folder reaches the catch below and resets it to False.
            Popuni()

        Catch ex As Exception
            ' The calendar could not be opened, so the empty Planer is not a valid mirror.
            imaOutlook = False

        End Try

    End Sub
    ''' <summary>
    ''' Creates one saved appointment per row, using Tekst as both body and subject. Returns True
    ''' even when the calendar folder is Nothing and nothing is written. Any exception shows a
    ''' message box and returns False, but appointments saved for earlier rows stay in Outlook.
    ''' Planer is not updated.
    ''' </summary>
    Public Function DodajRedove(ByVal redovi() As DataRow) As Boolean

        Dim kalendar As Microsoft.Office.Interop.Outlook.MAPIFolder
        Dim schedule As Microsoft.Office.Interop.Outlook.AppointmentItem

        Try


            kalendar = _Outlook.GetNamespace("MAPI").GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderCalendar)


            If Not kalendar Is Nothing Then

                For i As Integer = 0 To redovi.Length - 1

                    schedule = DirectCast(kalendar.Items.Add(), Microsoft.Office.Interop.Outlook.AppointmentItem)

                    If Not schedule Is Nothing Then

                        With schedule

                            .Body = redovi(i)("Tekst").ToString
                            .Subject = redovi(i)("Tekst").ToString

                            ' Vrsta 1 gives normal importance, 2 gives high, and any other number
                            ' gives low. A DBNull Vrsta makes CInt throw.
                            Select Case CInt(redovi(i)("Vrsta"))

                                Case 1
                                    .Importance = Microsoft.Office.Interop.Outlook.OlImportance.olImportanceNormal
                                Case 2
                                    .Importance = Microsoft.Office.Interop.Outlook.OlImportance.olImportanceHigh
                                Case Else
                                    .Importance = Microsoft.Office.Interop.Outlook.OlImportance.olImportanceLow

                            End Select

                            .Start = CDate(redovi(i)("DatumOd"))
                            .End = CDate(redovi(i)("DatumDo"))

                            .Save()

                        End With

                    End If

                Next


            End If

            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        Finally
            kalendar = Nothing
            schedule = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Walks the calendar items by 1-based index and copies each item's entry ID, start, end,
    ''' subject and importance into a new Planer row. Importance maps back as normal 1, high 2,
    ''' anything else 0. So a row written with Vrsta 5 is stored as low importance and reads back as
    ''' 0. A failure on one item shows a message box and ends the loop, and rows added before it
    ''' stay in Planer.
    ''' </summary>
    Private Function Popuni() As Byte

        Dim kalendar As Microsoft.Office.Interop.Outlook.MAPIFolder = _Outlook.GetNamespace("MAPI").GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderCalendar)
        Dim schedule As Microsoft.Office.Interop.Outlook.AppointmentItem
        Dim l As Integer
        Dim r As DataRow = Nothing

        Try

            l = kalendar.Items.Count

            For i As Integer = 1 To l

                schedule = kalendar.Items.Item(i)

                r = _Planer.NewRow

                r("ID") = schedule.EntryID
                r("DatumOd") = schedule.Start
                r("DatumDo") = schedule.End
                r("Tekst") = schedule.Subject

                Select Case schedule.Importance

                    Case Microsoft.Office.Interop.Outlook.OlImportance.olImportanceNormal
                        r("Vrsta") = CByte(1)

                    Case Microsoft.Office.Interop.Outlook.OlImportance.olImportanceHigh
                        r("Vrsta") = CByte(2)

                    Case Else
                        r("Vrsta") = CByte(0)

                End Select


                ' Items whose subject leaves Tekst as DBNull are dropped from the mirror.
                If Not r("Tekst").Equals(DBNull.Value) Then

                    _Planer.Rows.Add(r)

                End If

            Next


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' True only if Outlook started and the calendar folder was reached. The setter ignores the
    ''' value, and so do the setters below.
    ''' </summary>
    Public Property Alive() As Boolean

        Get
            Return imaOutlook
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
    Public Property Planer() As DataTable

        Get
            Return _Planer
        End Get
        Set(value As DataTable)

        End Set
    End Property


#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' A second Dispose call skips all cleanup because disposedValue is set after the first
        ' one.
        If Not Me.disposedValue Then

            If Not _Outlook Is Nothing Then

                ' Errors from Quit are swallowed so that both tables are still disposed.
                Try

                    _Outlook.Quit()
                    _Outlook = Nothing

                Catch ex As Exception

                End Try

            End If

            _Planer.Dispose()
            _Kontakti.Dispose()

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
