Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.DigitalCaliperReadout.formMain
        End Sub

    End Class

End Namespace
