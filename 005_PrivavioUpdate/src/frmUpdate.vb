''' <summary>
''' Runs a check-download-apply update cycle for the application inside a single form. Loading the
''' form triggers the update button handler, which starts tmr2; tmr2's tick calls CheckUpd to ask
''' PrivavioNet whether an update exists. When one exists, CheckUpd sets iNeedUpod, and a later
''' button click (or the UPD_AutoRunContinue setting) calls Con to start the download. The
''' Downloader events then drive the progress bar and end in RealComplete or onErr. RealComplete
''' either unpacks a definitions archive or launches the downloaded executable, and sets
''' updateSuccess when it succeeds. buttonCancel reads updateSuccess to decide whether to start the
''' package installer on close.
''' </summary>
Public Class frmUpdate
    Private WithEvents Downloader As WebFileDownloader = New WebFileDownloader
    Dim floPrivavioZip As ICSharpCode.SharpZipLib.Zip.FastZip = New ICSharpCode.SharpZipLib.Zip.FastZip
    Dim nets As New PrivavioLibrary.PrivavioNet
    Dim iNeedUpod As Boolean
    Dim strPath As String, updType As String
    Dim updateSuccess As Boolean
    Dim externalUpdate As UpdateRunner.UpdateProgram
    Dim pathSF As New PrivavioLibrary.SpecialFolders

    ''' <summary>
    ''' Starts the download only when PrivavioNet reports a connection; strPath and updType are
    ''' cached here because RealComplete later reads updType to pick the same branch and file name.
    ''' When updType is "zip" the target is definitions.zip; any other value is appended to
    ''' "\Update.exe", so for example updType ".new" gives Update.exe.new in the application folder.
    ''' The button stays disabled until a completion or failure handler re-enables it.
    ''' </summary>
    Private Function Con() As Boolean
        Try
            If PrivavioLibrary.PrivavioNet.IsConnected Then
                strPath = PrivavioLibrary.PrivavioNet.DownloadPath
                updType = PrivavioLibrary.PrivavioNet.updType
                buttonUpdate.Enabled = False
                lblUpdate.Text = PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "Loading")
                If updType = "zip" Then
                    Downloader.DownloadFileWithProgress(strPath, My.Application.Info.DirectoryPath & "\definitions.zip")
                Else
                    Downloader.DownloadFileWithProgress(strPath, My.Application.Info.DirectoryPath & "\Update.exe" & updType)
                End If
            Else
                txtInf.AppendText(Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "errConn"))
                ' Clearing the flag makes the next button click re-run the check through tmr2
                ' rather than retry the download.
                iNeedUpod = False
                buttonUpdate.Enabled = True
            End If
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try
    End Function

    ''' <summary>
    ''' Raised once the download size is known; the bar is reset and shown before the maximum is set
    ''' so each download starts from zero.
    ''' </summary>
    Private Sub SetProgMaximum(ByVal lngValue As Long) Handles Downloader.FileDownloadSizeObtained
        Try
            ProgBar.Value = 0
            ProgBar.Visible = True
            ' DoEvents lets the form repaint while download events are arriving.
            Application.DoEvents()
            ' A size above Int32.MaxValue makes Convert.ToInt32 throw; the exception is logged and
            ' the bar keeps its previous maximum.
            ProgBar.Maximum = Convert.ToInt32(lngValue)
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Finishes the download using the updType cached by Con. Every path stops the blinking timer
    ''' and leaves pic1 visible; only a successful extraction or a matching version sets
    ''' updateSuccess.
    ''' </summary>
    Private Sub RealComplete() Handles Downloader.FileDownloadComplete
        Try
            ProgBar.Visible = False
            If updType = "zip" Then
                txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "login5"))
                ' Retour stays False if ExtractZip throws, because the inner Catch discards the
                ' exception; that routes a corrupt or locked archive to the failure branch instead
                ' of the outer logger.
                Dim Retour As Boolean = False
                Try
                    floPrivavioZip.ExtractZip(My.Application.Info.DirectoryPath & "\definitions.zip", My.Application.Info.DirectoryPath, "")
                    Retour = True
                Catch ex As Exception
                End Try
                If Retour Then
                    txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "ezc"))
                    tmr.Enabled = False
                    pic1.Visible = True

                    ' The archive is deleted only after a successful extraction, so a failed one
                    ' stays on disk.
                    Kill(My.Application.Info.DirectoryPath & "\definitions.zip")
                    updateSuccess = True
                Else
                    txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "epz"))
                    iNeedUpod = False
                    tmr.Enabled = False
                    buttonUpdate.Enabled = True
                    pic1.Visible = True
                    Exit Sub
                End If
            Else
                lblUpdate.Text = "Ок"
                ' The date of the last update attempt is stored for the current user before the
                ' executable is launched.
                PrivavioLibrary.PrivavioSettings.SetPrivavioSetting(PrivavioLibrary.PrivavioSettings.sUser.CurrentUser, "Last_UPD", DateString, PrivavioLibrary.PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "createAut"))
                ' When the IsUpdUpgr flag is set, the updater is started without arguments and
                ' this form closes at once.
                If PrivavioLibrary.PrivavioNet.IsUpdUpgr = True Then
                    Process.Start(My.Application.Info.DirectoryPath & "\update.exe" & updType)
                    Me.Close()
                    Exit Sub
                ElseIf PrivavioLibrary.PrivavioNet.AUUpdate = True Then
                    ' With AUUpdate the updater gets the argument "1". UPD_Version is written
                    ' immediately, before the external program has run.
                    Process.Start(My.Application.Info.DirectoryPath & "\Update.exe" & updType, "1")
                    PrivavioLibrary.PrivavioSettings.SetPrivavioSetting(PrivavioLibrary.PrivavioSettings.sUser.CurrentUser, "UPD_Version", PrivavioLibrary.PrivavioNet.strVer, PrivavioLibrary.PrivavioRegistry.ERegistryValueTypes.REG_SZ)
                    Me.Close()
                    Exit Sub
                Else
                    ' Otherwise the form hides while UpdateRunner runs the downloaded file and
                    ' waits for it to exit. The form is shown again on either outcome.
                    Me.Visible = False
                    Me.externalUpdate.StrFilename = "\Update.exe" & updType
                    If UpdateRunner.RunAndWait(Me.externalUpdate) Then
                        Me.Visible = True
                        ' The update counts as applied only if the UPD_Version setting now equals
                        ' the version the server advertised. The setting is presumably written by
                        ' the external updater, since this branch never writes it. Any other value
                        ' clears iNeedUpod and re-enables the button for a fresh check.
                        Select Case PrivavioLibrary.PrivavioSettings.GetPrivavioSetting(PrivavioLibrary.PrivavioSettings.sUser.CurrentUser, "UPD_Version")
                            Case PrivavioLibrary.PrivavioNet.strVer
                                txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "updok"))
                                buttonUpdate.Enabled = False
                                tmr.Enabled = False
                                pic1.Visible = True
                                updateSuccess = True
                            Case Else
                                txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "ne"))
                                iNeedUpod = False
                                buttonUpdate.Enabled = True
                                tmr.Enabled = False
                                pic1.Visible = True
                        End Select
                    Else
                        Me.Visible = True
                        buttonUpdate.Enabled = True
                        tmr.Enabled = False
                        pic1.Visible = True
                    End If
                End If
            End If
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Download failure shows the exception message and resets the flag, so the next click starts a
    ''' new check instead of retrying the same download.
    ''' </summary>
    Private Sub onErr(ByVal ex As Exception) Handles Downloader.FileDownloadFailed
        Try
            Dim msgErr As String = ex.Message
            MsgBox(msgErr, MsgBoxStyle.Critical, "Ошибка при загрузке обновлений")
            buttonUpdate.Enabled = True
            tmr.Enabled = False
            iNeedUpod = False
        Catch ex1 As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex1)
        End Try
    End Sub
    ''' <summary>
    ''' Updates the bar with the byte count and writes a "done/total" size text. The total comes
    ''' back from ProgBar.Maximum, so it is the Int32 value set in SetProgMaximum.
    ''' </summary>
    Private Sub SetProgValue(ByVal lngValue As Long) Handles Downloader.AmountDownloadedChanged
        Try
            ProgBar.Value = Convert.ToInt32(lngValue)
            ProgBar.Text = WebFileDownloader.FormatFileSize(lngValue) & "/" & WebFileDownloader.FormatFileSize(ProgBar.Maximum)
            Application.DoEvents()
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Language and style must be loaded before the captions are read. The final call to the click
    ''' handler starts the check automatically, because iNeedUpod is still False at this point.
    ''' </summary>
    Private Sub frmUpdate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            PrivavioLibrary.PrivavioLang.InitLanguageFile()
            PrivavioLibrary.PrivavioFormStyles.LoadStyle(Me.StyleManager1)
            Me._lblTitle_0.Parent = Me._imgtop_4
            buttonUpdate.Text = PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "Check")
            buttonCancel.Text = PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "close")
            lblUpdate.Text = PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "Loading")
            Me.Text = lblUpdate.Text
            PrivavioLibrary.PrivavioLang.LoadFontChar(Me, PrivavioLibrary.PrivavioLang.currFontChar)
            Me.BackColor = Color.White
            buttonUpdate_Click(buttonUpdate, EventArgs.Empty)
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the blinking timer so it cannot tick on a closing form.
    ''' </summary>
    Private Sub frm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            tmr.Enabled = False
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets iNeedUpod to True only when DoINeedUpdate reports an update; the no-update and error
    ''' branches set it to False. The fallback branch, with no flags and no error, leaves it False
    ''' as well.
    ''' </summary>
    Private Sub CheckUpd()
        Try
            iNeedUpod = False
            If PrivavioLibrary.PrivavioNet.DoINeedUpdate Then
                buttonUpdate.Enabled = True
                tmr.Enabled = True
                txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "nup"))
                txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "actver") & ": " & PrivavioLibrary.PrivavioNet.strNowVer)
                txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "nver") & ": " & PrivavioLibrary.PrivavioNet.strVer)
                txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "fSize") & ": " & PrivavioLibrary.PrivavioNet.updFileSize)
                iNeedUpod = True
                If PrivavioLibrary.PrivavioNet.strTip <> "" Then txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioNet.strTip)
                ' When UPD_AutoRunContinue is 1, AutomaticDownload is written as 0 and the
                ' download starts without waiting for a click.
                If PrivavioLibrary.PrivavioSettings.GetPrivavioSetting(PrivavioLibrary.PrivavioSettings.sUser.CurrentUser, "UPD_AutoRunContinue") = 1 Then
                    PrivavioLibrary.PrivavioSettings.SetPrivavioSetting(PrivavioLibrary.PrivavioSettings.sUser.CurrentUser, "AutomaticDownload", 0, PrivavioLibrary.PrivavioRegistry.ERegistryValueTypes.REG_DWORD)
                    Con()
                End If
            Else
                If PrivavioLibrary.PrivavioNet.NoUpd Then
                    txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "wildNotUpd"))
                    txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "probIsUpd"))
                    iNeedUpod = False
                    buttonUpdate.Enabled = True
                    Exit Sub
                Else
                    ' An error flag, an error text or an empty version all count as failure. The
                    ' server text is shown when present; otherwise a generic localized message is
                    ' shown.
                    If PrivavioLibrary.PrivavioNet.iError Or PrivavioLibrary.PrivavioNet.strError <> "" Or PrivavioLibrary.PrivavioNet.strVer = "" Then
                        If PrivavioLibrary.PrivavioNet.strError = "" Then
                            txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "errPreUpd"))
                            iNeedUpod = False
                            buttonUpdate.Enabled = True
                        Else
                            txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioNet.strError)
                            iNeedUpod = False
                            buttonUpdate.Enabled = True
                        End If
                    Else
                        txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "pArise"))
                    End If
                End If
            End If
            ' Clears the "Loading" label on every path that does not exit early.
            lblUpdate.Text = ""
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Toggles pic1 on each tick to make it blink while an update is pending. Each handler that
    ''' disables tmr forces pic1 visible so it never ends hidden.
    ''' </summary>
    Private Sub tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr.Tick
        Try
            If Not pic1.Visible Then
                pic1.Visible = True
            Else
                If pic1.Visible Then
                    pic1.Visible = False
                End If
            End If
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try
    End Sub
    ''' <summary>
    ''' One-shot timer: it disables itself so CheckUpd runs once per start. Deferring the check this
    ''' way lets the form appear before the network call. The first message differs depending on
    ''' whether txtInf is still empty.
    ''' </summary>
    Private Sub tmr2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr2.Tick
        Try
            tmr2.Enabled = False
            If txtInf.Text = "" Then
                txtInf.AppendText(Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "loadFromServ"))
            Else
                txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "UpdPriv"))
            End If
            buttonUpdate.Enabled = False
            CheckUpd()
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The same button serves two steps. With iNeedUpod set it downloads; otherwise it schedules a
    ''' new check through tmr2.
    ''' </summary>
    Private Sub buttonUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonUpdate.Click
        Try
            If iNeedUpod Then
                buttonUpdate.Enabled = False
                txtInf.AppendText(Environment.NewLine & Environment.NewLine & PrivavioLibrary.PrivavioLang.lang.GetValue("frmUpdate", "loadFromServ"))
                Con()
            Else
                tmr2.Enabled = True
            End If
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The package installer is started only after a successful update. Finally closes the form
    ''' even if starting the process throws.
    ''' </summary>
    Private Sub buttonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Try
            If updateSuccess Then
                Process.Start(System.Windows.Forms.Application.StartupPath & "\PrivavioPackageInstaller.exe")
            End If
        Catch ex As Exception
            PrivavioLibrary.PrivavioLog.Handle(ex)
        Finally
            Me.Close()
        End Try
    End Sub
    Private Sub LinkClick(sender As Object, e As System.Windows.Forms.LinkClickedEventArgs) Handles txtInf.LinkClicked
        PrivavioLibrary.PrivavioNet.ExecuteLink(e.LinkText)
    End Sub
    ''' <summary>
    ''' Scrolling to the caret after each append keeps the newest message visible.
    ''' </summary>
    Private Sub txtInf_TextChanged(sender As Object, e As EventArgs) Handles txtInf.TextChanged
        txtInf.Refresh()
        txtInf.ScrollToCaret()
    End Sub
End Class
