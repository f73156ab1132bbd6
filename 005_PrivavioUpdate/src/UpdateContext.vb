''' <summary>The update package is this program itself: its Info is My.Application.Info.</summary>
Friend Module UpdateContext

    Friend ReadOnly Property UpdatePackage() As Microsoft.VisualBasic.ApplicationServices.ApplicationBase
        Get
            Return My.Application
        End Get
    End Property

End Module
