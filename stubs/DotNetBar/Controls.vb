' Stand-in for DevComponents DotNetBar's DevComponents.DotNetBar.Controls (ProgressBarX,
' ReflectionImage, ListViewEx), not served here: plain WinForms controls with the members the
' project calls; the look is not drawn.
Imports System.Drawing
Imports System.Windows.Forms

Namespace DotNetBar.Controls

    ''' <summary>A ProgressBar; ProgressType Marquee makes it a marquee bar.</summary>
    Public Class ProgressBarX
        Inherits ProgressBar

        Private _progressType As eProgressItemType

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property ChunkColor As Color
        Public Property ChunkColor2 As Color
        Public Property FocusCuesEnabled As Boolean
        Public Property TextVisible As Boolean
        Public Shadows Property Style As eDotNetBarStyle

        Public Property ProgressType As eProgressItemType
            Get
                Return _progressType
            End Get
            Set(ByVal value As eProgressItemType)
                _progressType = value
                MyBase.Style = If(value = eProgressItemType.Marquee, ProgressBarStyle.Marquee, ProgressBarStyle.Blocks)
            End Set
        End Property
    End Class

    ''' <summary>A PictureBox showing its Image; no reflection is drawn.</summary>
    Public Class ReflectionImage
        Inherits PictureBox
    End Class

    ''' <summary>A ListView.</summary>
    Public Class ListViewEx
        Inherits ListView
    End Class

End Namespace
