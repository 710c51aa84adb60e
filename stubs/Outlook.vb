' Stand-in for the Outlook interop assembly (Microsoft.Office.Interop.Outlook). The desktop mail
' client is a host program and is not rebuilt: this holds only the members OutlookConnector calls,
' over one default calendar that lives for the process and is shared by every Application.
Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlDefaultFolders
        olFolderCalendar
    End Enum

    Public Enum OlImportance
        olImportanceLow
        olImportanceNormal
        olImportanceHigh
    End Enum

    Public Class Application

        Private Shared ReadOnly Kalendar As New MAPIFolder

        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return New [NameSpace](Kalendar)
        End Function

        Public Sub Quit()
        End Sub

    End Class

    Public Class [NameSpace]

        Private ReadOnly _Kalendar As MAPIFolder

        Friend Sub New(ByVal kalendar As MAPIFolder)
            _Kalendar = kalendar
        End Sub

        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            Return _Kalendar
        End Function

    End Class

    Public Class MAPIFolder

        Public ReadOnly Property Items As New Items

    End Class

    Public Class Items

        Private ReadOnly _Spremljeni As New List(Of AppointmentItem)

        ''' <summary>
        ''' The new item joins the calendar only when it is saved.
        ''' </summary>
        Public Function Add() As Object
            Return New AppointmentItem(Me)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _Spremljeni.Count
            End Get
        End Property

        ''' <summary>
        ''' Items are numbered from 1.
        ''' </summary>
        Public Function Item(ByVal Index As Object) As Object
            Return _Spremljeni(CInt(Index) - 1)
        End Function

        Friend Sub Spremi(ByVal stavka As AppointmentItem)
            If Not _Spremljeni.Contains(stavka) Then
                stavka.EntryID = Guid.NewGuid().ToString("N").ToUpper()
                _Spremljeni.Add(stavka)
            End If
        End Sub

    End Class

    Public Class AppointmentItem

        Private ReadOnly _Items As Items

        Friend Sub New(ByVal items As Items)
            _Items = items
        End Sub

        Public Property Body As String
        Public Property Subject As String
        Public Property Importance As OlImportance = OlImportance.olImportanceNormal
        Public Property Start As Date
        Public Property [End] As Date
        Public Property EntryID As String

        Public Sub Save()
            _Items.Spremi(Me)
        End Sub

    End Class

End Namespace
