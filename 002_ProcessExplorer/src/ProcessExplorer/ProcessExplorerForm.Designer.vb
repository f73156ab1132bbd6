Namespace ProcessExplorer
Partial Friend Class ProcessExplorerForm
    Inherits DevComponents.DotNetBar.Office2007Form
#Region "Windows Form Designer generated code "
    Public WithEvents _lblTitle_0 As System.Windows.Forms.Label
    Public WithEvents Image2 As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents cmdProcExp As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
    Public WithEvents TopImages As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents imtop As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents lblSplash As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents lblTitle As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents ExtraLabels As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents picContainer As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
    Public WithEvents xtLabel As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
#End Region
End Class
End Namespace
