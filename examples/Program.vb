''' <summary>
''' Runs one example, chosen by the first command-line argument compared in lower case, and prints
''' the usage line when the argument is missing or unknown; Ispisi prints each row of a table, which
''' the calendar examples use to show what they read back.
''' </summary>
Module Program

    Sub Main(ByVal args As String())
        Select Case If(args.Length > 0, args(0).ToLower, String.Empty)
            Case "outlook"
                OutlookPrimjer.Pokreni()
            Case "tipovi"
                TipoviPrimjer.Pokreni()
            Case "gugl"
                GuglPrimjer.Pokreni()
            Case Else
                Console.WriteLine("Examples.exe outlook|tipovi|gugl")
        End Select
    End Sub

    Public Sub Ispisi(ByVal planer As DataTable)
        For Each r As DataRow In planer.Rows
            Console.WriteLine(String.Join(" | ", r.ItemArray))
        Next
    End Sub

End Module
