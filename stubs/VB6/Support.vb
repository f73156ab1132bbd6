' Stand-in for the Support module of Microsoft.VisualBasic.Compatibility.VB6, which Mono does not carry.
Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        ''' <summary>The instance handle of the calling program's main module.</summary>
        Public Function GetHInstance() As IntPtr
            Return Marshal.GetHINSTANCE(Assembly.GetCallingAssembly().GetModules()(0))
        End Function

        Public Function FontChangeName(ByVal CurrentFont As Font, ByVal Name As String) As Font
            Return New Font(Name, CurrentFont.Size, CurrentFont.Style, CurrentFont.Unit, CurrentFont.GdiCharSet, CurrentFont.GdiVerticalFont)
        End Function

        Public Function FontChangeSize(ByVal CurrentFont As Font, ByVal Size As Single) As Font
            Return New Font(CurrentFont.Name, Size, CurrentFont.Style, CurrentFont.Unit, CurrentFont.GdiCharSet, CurrentFont.GdiVerticalFont)
        End Function

        Public Function FontChangeGdiCharSet(ByVal CurrentFont As Font, ByVal GdiCharSet As Byte) As Font
            Return New Font(CurrentFont.Name, CurrentFont.Size, CurrentFont.Style, CurrentFont.Unit, GdiCharSet, CurrentFont.GdiVerticalFont)
        End Function

    End Module

End Namespace
