Namespace My

    ' The start: MyType WindowsForms runs this application with its main form.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Auti.Form1
        End Sub

    End Class

End Namespace
