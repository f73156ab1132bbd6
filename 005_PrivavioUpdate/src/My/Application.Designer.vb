Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.PrivavioUpdate.frmUpdate
        End Sub

    End Class

End Namespace
