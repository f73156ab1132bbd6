' Saves and restores per-user window layout, list and tree column widths, fonts and the DotNetBar
' style through PrivavioSettings, with one key per form, control or column. Load and save routines
' pair up by building the same key strings: SaveFormState writes what LoadFormState and
' LoadColumnSizes read, and SaveFont writes what LoadFont reads. GetControls walks the whole
' control tree so that nested list views and trees are found. Most routines first consult
' Licensing.LicenseManager.DecryptKeyBlock and return early depending on its result. The form and
' column routines swallow every exception, so a failure leaves the form partly restored rather
' than stopping the caller.
#Region "Imports"
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports DevComponents
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls

#End Region
Public Module PrivavioFormStyles

#Region "Form Style"

    Public Sub LoadFormState(ByVal frm As Form)
        If (Licensing.LicenseManager.DecryptKeyBlock(104)) Then Exit Sub
        Try
            Dim sWidth As String = PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, frm.Name + "_FormWidth")
            Dim sHeight As String = PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, frm.Name + "_FormHeight")
            Dim sWindowState As String = PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, frm.Name + "_FormState")
            Dim sLocationX As String = PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, frm.Name + "_FormLocationX")
            Dim sLocationY As String = PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, frm.Name + "_FormLocationY")

            Dim iHeight As Integer = 0
            Dim iWidth As Integer = 0
            Dim iLocationX As Integer = 0
            Dim iLocationY As Integer = 0
            Dim bLocationSetState As Boolean = False
            ' The value stored under _FormWidth sets Width, and _FormHeight sets Height below. A
            ' stored value of 100 or less, for example "80", is ignored and the form keeps its
            ' designer size.
            If Integer.TryParse(sWidth, iHeight) Then
                If iHeight > 100 Then
                    frm.Width = iHeight
                End If
            End If
            If Integer.TryParse(sHeight, iWidth) Then
                If iWidth > 100 Then
                    frm.Height = iWidth
                End If
            End If
            ' Only a stored X position switches the form to manual placement. A missing or
            ' negative X centres the form on screen even when Y was applied.
            If Integer.TryParse(sLocationX, iLocationX) Then
                If iLocationX >= 0 Then
                    frm.Left = iLocationX
                    bLocationSetState = True
                End If
            End If
            If Integer.TryParse(sLocationY, iLocationY) Then
                If iLocationY >= 0 Then
                    frm.Top = iLocationY
                End If
            End If

            ' The stored size has already been applied by this point, so the form has that size to
            ' return to when it is later restored from maximized.
            If sWindowState = "Maximized" Then
                frm.WindowState = FormWindowState.Maximized
            End If

            If Not bLocationSetState Then
                frm.StartPosition = FormStartPosition.CenterScreen
            Else
                frm.StartPosition = FormStartPosition.Manual
            End If

        Catch
        End Try
    End Sub

    Public Sub LoadColumnSizes(ByVal frm As Form)
        If Not (Licensing.LicenseManager.DecryptKeyBlock(108)) Then Exit Sub
        Try
            Dim columnWidth As String
            Dim columnIndex As Integer
            ' ListViewEx columns are keyed by column Name, so renaming a column loses its saved
            ' width.
            For Each LV As ListViewEx In GetControls(frm, GetType(ListViewEx))
                For Each colHead As ColumnHeader In LV.Columns
                    columnWidth = PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, frm.Name & LV.Name & "_ColumnSize_" & colHead.Name)
                    If columnWidth <> "" Then
                        columnIndex = 0
                        If Integer.TryParse(columnWidth, columnIndex) Then
                            colHead.Width = columnIndex
                        End If
                    End If
                Next
            Next
            ' Plain ListView columns are keyed by position, for example form "frmMain", list
            ' "lvFiles", column 2 gives "frmMainlvFiles_ColumnSize_2". Because GetControls matches
            ' with IsAssignableFrom, this pass also visits controls of any type derived from
            ' ListView.
            For Each LV As ListView In GetControls(frm, GetType(ListView))
                For Each colHead As ColumnHeader In LV.Columns
                    columnWidth = PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, frm.Name & LV.Name & "_ColumnSize_" & colHead.Index)
                    If columnWidth <> "" Then
                        columnIndex = 0
                        If Integer.TryParse(columnWidth, columnIndex) Then
                            colHead.Width = columnIndex
                        End If
                    End If
                    Dim iNewIndex As Short = 0
                    Dim sColumnIndex As String = PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, frm.Name & LV.Name & "_ColumnOrder_" & colHead.Index)
                    If sColumnIndex <> "" Then
                        ' DisplayIndex is restored column by column in Index order, matching the
                        ' "_ColumnOrder_" keys that SaveFormState writes.
                        If Short.TryParse(sColumnIndex, iNewIndex) Then
                            colHead.DisplayIndex = iNewIndex
                        End If
                    End If
                Next
            Next

            For Each adv As AdvTree.AdvTree In GetControls(frm, GetType(AdvTree.AdvTree))
                Dim width As Integer = 0
                For Each colHead As AdvTree.ColumnHeader In adv.Columns
                    ' AdvTree keys put an underscore between form and control names, unlike the
                    ' ListView keys. A parsed width turns off AutoSize so that the absolute width
                    ' takes effect.
                    If Integer.TryParse(PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, frm.Name & "_" & adv.Name & "_ColumnSize_" & colHead.Name), width) Then
                        colHead.Width.AutoSize = False
                        colHead.Width.Absolute = width
                    End If
                Next
            Next
        Catch ex As Exception
        End Try

    End Sub

    Public Sub SaveFormState(ByVal frm As Form)
        If Not (Licensing.LicenseManager.DecryptKeyBlock(112)) Then Exit Sub
        Try
            Dim bMaximized As Boolean = False
            If frm.WindowState = FormWindowState.Maximized Then
                SetPrivavioSetting(PrivavioSettings.sUser.Current, frm.Name & "_FormState", "Maximized", PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                bMaximized = True
            Else
                SetPrivavioSetting(PrivavioSettings.sUser.Current, frm.Name & "_FormState", "Normal", PrivavioRegistry.ERegistryValueTypes.REG_SZ)
            End If

            ' A maximized or minimized form saves no size, so the last normal size stays stored.
            ' LoadFormState applies that size before maximizing.
            If Not bMaximized AndAlso frm.WindowState <> FormWindowState.Minimized Then
                If frm.Width > 100 Then
                    SetPrivavioSetting(PrivavioSettings.sUser.Current, frm.Name & "_FormWidth", frm.Width.ToString, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                End If
                If frm.Height > 100 Then
                    SetPrivavioSetting(PrivavioSettings.sUser.Current, frm.Name & "_FormHeight", frm.Height.ToString, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                End If
            End If
            ' A minimized WinForms form reports a far negative Left and Top, so these checks keep
            ' a minimized position out of storage. A form placed on a monitor left of or above the
            ' primary one is skipped for the same reason.
            If frm.Left >= 0 Then
                SetPrivavioSetting(PrivavioSettings.sUser.Current, frm.Name & "_FormLocationX", frm.Left.ToString, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
            End If

            If frm.Top >= 0 Then
                SetPrivavioSetting(PrivavioSettings.sUser.Current, frm.Name & "_FormLocationY", frm.Top.ToString, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
            End If

            ' Column widths are written unconditionally under the same key formats that
            ' LoadColumnSizes reads.
            For Each LV As ListViewEx In GetControls(frm, GetType(ListViewEx))
                For Each colHead As ColumnHeader In LV.Columns
                    SetPrivavioSetting(PrivavioSettings.sUser.Current, frm.Name & LV.Name & "_ColumnSize_" & colHead.Name, colHead.Width.ToString, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                Next
            Next
            For Each LV As ListView In GetControls(frm, GetType(ListView))
                For Each colHead As ColumnHeader In LV.Columns
                    SetPrivavioSetting(PrivavioSettings.sUser.Current, frm.Name & LV.Name & "_ColumnSize_" & colHead.Index, colHead.Width.ToString, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                    SetPrivavioSetting(PrivavioSettings.sUser.Current, frm.Name & LV.Name & "_ColumnOrder_" & colHead.Index, colHead.DisplayIndex.ToString, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                Next
            Next

            For Each adv As AdvTree.AdvTree In GetControls(frm, GetType(AdvTree.AdvTree))
                For Each colHead As AdvTree.ColumnHeader In adv.Columns
                    ' Width.Absolute is written even while the column is auto-sized.
                    ' LoadColumnSizes then turns AutoSize off, so the value stored here becomes
                    ' fixed.
                    SetPrivavioSetting(PrivavioSettings.sUser.Current, frm.Name & "_" & adv.Name & "_ColumnSize_" & colHead.Name, colHead.Width.Absolute.ToString, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                Next
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns the matching controls below cc in depth-first order, with each parent before its
    ''' children. cc itself is not included.
    ''' </summary>
    Public Function GetControls(ByVal cc As Control, ByVal [ctype] As Type) As ArrayList
        Dim list As New ArrayList()
        GetControls(list, cc.Controls, [ctype])
        Return list
    End Function
    Private Sub GetControls(ByRef list As ArrayList, ByVal col As Control.ControlCollection, ByVal type As Type)
        For Each cc As Control In col
            ' A Nothing type matches every control, which is how the ContainerControl overload
            ' collects all of them.
            If type Is Nothing OrElse type.IsAssignableFrom(cc.GetType()) Then
                list.Add(cc)
            End If
            ' The check recurses into every child collection, including those of controls that did
            ' not match.
            If cc.HasChildren Then
                GetControls(list, cc.Controls, type)
            End If
        Next
    End Sub
    Public Function GetControls(ByVal cc As ContainerControl) As ArrayList
        Return GetControls(cc, Nothing)
    End Function
    ''' <summary>
    ''' Restores AdvTree column widths by position under keys such as "tvFolders0_cellWidth", which
    ''' are separate from the form-scoped keys used by LoadColumnSizes. There is no exception
    ''' handler, so a settings failure reaches the caller.
    ''' </summary>
    Public Sub LoadTreeViewColumnsSizes(ByVal treeV As AdvTree.AdvTree)
        If Licensing.LicenseManager.DecryptKeyBlock(116) Then Exit Sub
        Dim columnWidth As Integer = 0
        Dim ColumnWidth1 As Integer = 0
        Dim i As Integer = 0


        For Each ch As AdvTree.ColumnHeader In treeV.Columns
            If Integer.TryParse(PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, treeV.Name + i.ToString + "_cellWidth"), ColumnWidth1) Then
                ch.Width.AutoSize = False
                ch.Width.Absolute = ColumnWidth1
            End If
            i = i + 1
        Next

    End Sub

    Public Function LoadFont(ByVal FontOwner As String) As Drawing.Font 'used at startup to create and initialize a font to apply to a GUI control
        ' Exit Function here returns Nothing, so callers must handle a missing font.
        If (Licensing.LicenseManager.DecryptKeyBlock(120)) Then Exit Function
        Dim FontFamily As String = PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, FontOwner + "_FontFamily")
        If FontFamily = "" Then FontFamily = "Tahoma"

        Dim FontSize As Single = 0
        ' A missing, unparsable or zero size falls back to 8 points.
        Single.TryParse(PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, FontOwner + "_FontSize"), FontSize)
        If FontSize = 0 Then FontSize = 8

        Dim FontStyleString As String = PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, FontOwner + "_FontStyle")
        If FontStyleString = "" Then FontStyleString = "Regular"

        Dim FontStyle As Integer
        ' Only single style names match. A combined style saved by SaveFont, for example "Bold,
        ' Italic", falls to Regular.
        Select Case FontStyleString
            Case Is = "Bold"
                FontStyle = Drawing.FontStyle.Bold
            Case Is = "Italic"
                FontStyle = Drawing.FontStyle.Italic
            Case Is = "Regular"
                FontStyle = Drawing.FontStyle.Regular
            Case Is = "Strikeout"
                FontStyle = Drawing.FontStyle.Strikeout
            Case Is = "Underline"
                FontStyle = Drawing.FontStyle.Underline
            Case Else
                FontStyle = Drawing.FontStyle.Regular

        End Select
        Dim FontCharSet As Byte = 0
        ' A missing or out-of-range charset leaves 0.
        Byte.TryParse(PrivavioSettings.GetPrivavioSettingString(PrivavioSettings.sUser.Current, FontOwner + "_FontCharSet"), FontCharSet)

        Dim AppFont As New Drawing.Font(FontFamily, FontSize, FontStyle, GraphicsUnit.Point, FontCharSet)
        Return AppFont
    End Function
    ''' <summary>
    ''' Writes the four keys that LoadFont reads, using the font's own Name, Size, Style and
    ''' GdiCharSet text.
    ''' </summary>
    Public Sub SaveFont(ByVal fFont As Drawing.Font, ByVal FontOwner As String)
        If Licensing.LicenseManager.DecryptKeyBlock(124) Then Exit Sub
        SetPrivavioSetting(PrivavioSettings.sUser.Current, FontOwner & "_FontFamily", fFont.Name.ToString, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
        SetPrivavioSetting(PrivavioSettings.sUser.Current, FontOwner & "_FontSize", fFont.Size.ToString, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
        SetPrivavioSetting(PrivavioSettings.sUser.Current, FontOwner & "_FontStyle", fFont.Style.ToString, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
        SetPrivavioSetting(PrivavioSettings.sUser.Current, FontOwner & "_FontCharSet", fFont.GdiCharSet.ToString, PrivavioRegistry.ERegistryValueTypes.REG_SZ)
    End Sub
    Public Sub LoadStyle(ByVal StyleManager As DevComponents.DotNetBar.StyleManager)
        Try
            'Both style and tint are loaded together.
            Dim sResult As String
            Dim iResult As Integer
            ' A Nothing result means no style is stored, and in that case neither the style nor
            ' the tint is applied.
            sResult = PrivavioSettings.GetPrivavioSetting(PrivavioSettings.sUser.Current, "Style")
            If Not sResult Is Nothing Then
                Dim sName As String = ("DevComponents.DotNetBar.eStyle." & sResult)
                Dim fstyle As DevComponents.DotNetBar.eStyle
                ' An unknown style name makes Enum.Parse throw. The exception is swallowed, so the
                ' tint is skipped as well.
                fstyle = CType([Enum].Parse(GetType(eStyle), sResult), DevComponents.DotNetBar.eStyle)
                DevComponents.DotNetBar.StyleManager.ChangeStyle(fstyle, Drawing.Color.Empty)
            End If
            ' Tint is applied only when a style was found, because the check below tests sResult
            ' rather than the tint value.
            iResult = PrivavioSettings.GetPrivavioSetting(PrivavioSettings.sUser.Current, "Tint")
            If Not sResult Is Nothing Then
                DevComponents.DotNetBar.StyleManager.ColorTint = Color.FromArgb(iResult)
            End If
        Catch ex As Exception
        End Try


    End Sub

#End Region

End Module
