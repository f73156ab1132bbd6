Namespace My

    Partial Friend Class MyApplication

        ' AddStartupForm adds its entries through My.Forms.StartupForm, so the main window is
        ' that default instance.
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.My.Forms.StartupForm
        End Sub

    End Class

End Namespace
