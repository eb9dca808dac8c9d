' Names the default frmmain instance as the form the application framework opens first.
Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.PrilaRa.frmmain
        End Sub

    End Class

End Namespace
