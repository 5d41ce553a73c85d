Imports System.IO
Imports System.Data.OleDb

Partial Public Class AutoBackup
    Inherits System.Windows.Forms.Form

#Region "sub write_lastBackup_to_DB"
    ''' <summary>
    ''' Stores the date of each checked backup entry. Backup_Date and Backup_Name are indexed like
    ''' the items of CLB_Backup, so CheckedIndices(i) picks the matching pair. Example: with items 0
    ''' and 2 checked, the loop runs twice, for index 0 and then index 2.
    ''' </summary>
    Public Sub write_lastBackup_to_DB()
        Try
            con.Open()

            For i = 0 To CLB_Backup.CheckedItems.Count - 1
                DBcmd.CommandText = "update backups set lastbackup = ? " & _
                        " where backupname = ?"
                DBcmd.Parameters.Clear()
                ' CStr turns the date into text in the current culture, so a later read has to
                ' parse it with the same culture.
                DBcmd.Parameters.AddWithValue("@lastbackup", CStr(Backup_Date(CLB_Backup.CheckedIndices(i))))
                ' Apostrophes in the name are written as ##39##, and the WHERE clause only finds
                ' rows whose name is stored in that form. A Nothing name becomes an empty string.
                DBcmd.Parameters.AddWithValue("@backupname", If(Backup_Name(CLB_Backup.CheckedIndices(i)), "").Replace("'", "##39##"))
                DBcmd.ExecuteNonQuery()
                DBcmd.Parameters.Clear()
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' These run after the Try block on both success and failure, so the shared DBcmd keeps no
        ' stale parameters and the shared connection is closed.
        DBcmd.Parameters.Clear()
        con.Close()
    End Sub
#End Region

#Region "sub write_settings_to_DB"
    ''' <summary>
    ''' Replaces the whole settings table with the Settings_Name, Settings_Dir and Settings_Switch
    ''' lists, which are read as parallel lists by position.
    ''' </summary>
    Public Sub write_settings_to_DB()
        Try
            con.Open()
            Dim result As Integer

            ' Every row is deleted first, so any setting missing from the lists is gone after the
            ' save.
            DBcmd.CommandText = "delete from settings "
            result = DBcmd.ExecuteNonQuery

            For i = 0 To Settings_Name.Count - 1
                DBcmd.CommandText = "insert into settings (name, dir, switch) values (?, ?, ? )"
                DBcmd.Parameters.Clear()
                DBcmd.Parameters.AddWithValue("@name", If(Settings_Name(i), ""))
                DBcmd.Parameters.AddWithValue("@dir", If(Settings_Dir(i), ""))
                DBcmd.Parameters.AddWithValue("@switch", Settings_Switch(i))
                ' result keeps only the count of the last statement run. Example: three settings
                ' leave result = 1 from the last insert; with no settings it holds the number of
                ' rows the delete removed.
                result = DBcmd.ExecuteNonQuery
                DBcmd.Parameters.Clear()
            Next
            ' The success message is skipped while an update runs, and also when the table was
            ' empty and there was nothing to insert.
            If result > 0 And UpdateIsRunning = False Then
                MsgBox("Einstellungen wurden erfolgreich gespeichert", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            MsgBox("Settings speichern: " & ex.Message)
        End Try
        DBcmd.Parameters.Clear()
        con.Close()
    End Sub
#End Region

#Region "sub Vergleich"
    ''' <summary>
    ''' Each call flips Blinker while there are unsaved changes, so calling it again and again makes
    ''' the button of the current tab flash between OrangeRed and the default look.
    ''' </summary>
    Public Sub Vergleich()
        Select Case Me.TabControl.SelectedIndex
            Case 1  'Tabseite BackupEdit
                ' FreigabeVergleich gates the check. The Temp* fields hold the entry as it was
                ' loaded, and any differing text box counts as a change.
                If FreigabeVergleich = True Then
                    If TempBackupName <> TB_backup_name.Text Or TempBackupDir <> TB_backup_dir_name.Text Or TempLastBackup <> TB_backup_last_backup.Text Or TempBackupDay <> TB_backup_days.Text Then
                        ' EintragChanged is only ever set to True here, never cleared.
                        EintragChanged = True
                        If Blinker = False Then
                            Me.BTN_check.BackColor = Color.OrangeRed
                            Blinker = True
                        ElseIf Blinker = True Then
                            Me.BTN_check.BackColor = Color.Empty
                            Me.BTN_check.UseVisualStyleBackColor = True
                            Blinker = False
                        End If
                    Else
                        ' With no difference the colour is reset but Blinker keeps its value, so
                        ' the next flash may begin in either phase.
                        Me.BTN_check.BackColor = Color.Empty
                        Me.BTN_check.UseVisualStyleBackColor = True
                    End If
                End If


            Case 2   'Tabseite Einstellungen
                Dim istGleich As Boolean
                istGleich = True
                ' Rows are matched to controls by the control's Name. Rows with other names are
                ' ignored, and a control with no row raises no difference.
                If Settings_Name.Count > 0 Then
                    Try
                        For j As Integer = 0 To Settings_Name.Count - 1       'mit Datenbank vergleich
                            If Settings_Name(j) = TB_set_backup_dir1.Name Then
                                ' Text settings compare Settings_Dir, while check box settings
                                ' compare Settings_Switch with Checked.
                                If Not Settings_Dir(j) = TB_set_backup_dir1.Text Then istGleich = False
                            End If
                            If Settings_Name(j) = TB_set_backup_dir2.Name Then
                                If Not Settings_Dir(j) = TB_set_backup_dir2.Text Then istGleich = False
                            End If
                            If Settings_Name(j) = CB_add_backup.Name Then
                                If Not Settings_Switch(j) = CB_add_backup.Checked Then istGleich = False
                            End If
                            If Settings_Name(j) = CB_no_gui.Name Then
                                If Not Settings_Switch(j) = CB_no_gui.Checked Then istGleich = False
                            End If
                            If Settings_Name(j) = CB_infobox_show.Name Then
                                If Not Settings_Switch(j) = CB_infobox_show.Checked Then istGleich = False
                            End If
                            If Settings_Name(j) = CB_start_prog.Name Then
                                If Not Settings_Switch(j) = CB_start_prog.Checked Then istGleich = False
                            End If
                            If Settings_Name(j) = CB_update_only.Name Then
                                If Not Settings_Switch(j) = CB_update_only.Checked Then istGleich = False
                            End If
                            If Settings_Name(j) = CB_auto_update.Name Then
                                If Not Settings_Switch(j) = CB_auto_update.Checked Then istGleich = False
                            End If
                            If Settings_Name(j) = TB_sec.Name Then
                                If Not Settings_Dir(j) = TB_sec.Text Then istGleich = False
                            End If
                            If Settings_Name(j) = CB_new_subdir.Name Then
                                If Not Settings_Switch(j) = CB_new_subdir.Checked Then istGleich = False
                            End If
                            If Settings_Name(j) = CB_new_subdir2.Name Then
                                If Not Settings_Switch(j) = CB_new_subdir2.Checked Then istGleich = False
                            End If
                        Next
                    Catch : End Try
                End If

                ' An empty settings list counts as unsaved, so the save button flashes until the
                ' settings are first written.
                If Not istGleich = True Or Settings_Name.Count = 0 Then
                    If Blinker = False Then
                        Me.BTN_save_settings.BackColor = Color.OrangeRed
                        Blinker = True
                    ElseIf Blinker = True Then
                        Me.BTN_save_settings.BackColor = Color.Empty
                        Me.BTN_save_settings.UseVisualStyleBackColor = True
                        Blinker = False
                    End If
                Else
                    Me.BTN_save_settings.BackColor = Color.Empty
                    Me.BTN_save_settings.UseVisualStyleBackColor = True
                End If
        End Select
    End Sub
#End Region

#Region "sub Zeichenkontrolle"
    ''' <summary>
    ''' Checks the path text boxes of the current tab for forbidden characters and turns the
    ''' dependent buttons off or on.
    ''' </summary>
    Public Sub Zeichenkontrolle()
        Select Case Me.TabControl.SelectedIndex
            Case 1   'TabSeite Backup Einträge
                If Func_Zeichenkontrolle(TB_backup_dir_name.Text) Then
                    ' ZeichenNIO latches the error, so the message box appears once per invalid
                    ' stretch and not on every call while the text stays bad.
                    If ZeichenNIO = False Then
                        ZeichenNIO = True
                        BTN_check.Enabled = False
                        MsgBox("Achtung folgende Zeichen dürfen nicht enthalten sein:" & Chr(13) & Chr(10) & " ! ? < > ' * / | " & Chr(34), MsgBoxStyle.Critical, "Ungültiges Zeichen")
                    End If
                Else
                    ZeichenNIO = False
                    BTN_check.Enabled = True
                End If
            Case 2  'TabSeite Einstellung
                If Func_Zeichenkontrolle(TB_set_backup_dir1.Text) Or Func_Zeichenkontrolle(TB_set_backup_dir2.Text) Then
                    If ZeichenNIO = False Then
                        ZeichenNIO = True
                        BTN_save_settings.Enabled = False
                        BTN_backup.Enabled = False
                        MsgBox("Achtung folgende Zeichen dürfen nicht enthalten sein:" & Chr(13) & Chr(10) & " ! ? < > ' * / | " & Chr(34), MsgBoxStyle.Critical, "Ungültiges Zeichen")
                    End If
                Else
                    ZeichenNIO = False
                    BTN_save_settings.Enabled = True
                    ' The backup button comes back only when there is at least one backup entry to
                    ' run.
                    If CLB_Backup.Items.Count > 0 Then
                        BTN_backup.Enabled = True
                    End If
                End If
        End Select
    End Sub
#End Region

#Region "sub UpdateDoneUpdate"
    ''' <summary>
    ''' File names are appended straight onto Datenbankpath, so that path has to end with a
    ''' separator.
    ''' </summary>
    Public Sub UpdateDoneUpdate()
        If UpdateDone = True Then
            ' The marker is deleted first. Success then means both the update executable and the
            ' marker are gone.
            If File.Exists(Datenbankpath & "Update.done") Then File.Delete(Datenbankpath & "Update.done")
            If File.Exists(Datenbankpath & "AutoBackup-update.exe") = False And File.Exists(Datenbankpath & "Update.done") = False Then
                MsgBox("Update auf neue Version " & Toolversion & " erfolgreich beendet", MsgBoxStyle.Information)
            Else
                MsgBox("Achtung! Das letzte Update wurde leider nicht erfolgreich abgeschlossen!" & Chr(13) & Chr(10) & _
                       "Bitte beenden Sie das AutoBackup-Tool und starten die Update.bat im Ordner:" & Chr(13) & Chr(10) & _
                       Datenbankpath, MsgBoxStyle.Critical)
                ' After the warning, leftovers are removed on a best-effort basis.
                If File.Exists(Datenbankpath & "AutoBackup-update.exe") Then File.Delete(Datenbankpath & "AutoBackup-update.exe")
                If File.Exists(Datenbankpath & "Update.done") Then File.Delete(Datenbankpath & "Update.done")
            End If
        End If
    End Sub
#End Region

#Region "function Func_DateiDownload"
    ''' <summary>
    ''' Returns a boxed Boolean. It is True only when a download reaches at least Dateigröße bytes,
    ''' within at most three attempts (versuch 0 to 2).
    ''' </summary>
    Public Function Func_DateiDownload(ByVal DownloadVerzeichnis As String, ByVal LokalDateiname As String, ByVal DownloadWebUrl As String, ByVal WebDateiname As String, ByVal Dateigröße As Integer) As Object
        Func_DateiDownload = False
        Try
            For versuch As Integer = 0 To 2
                ' Any old local copy is removed first, so the size check only sees a fresh
                ' download. If the delete leaves the file in place, the attempt is used up on a
                ' warning.
                If File.Exists(DownloadVerzeichnis & LokalDateiname) Then File.Delete(DownloadVerzeichnis & LokalDateiname)
                If File.Exists(DownloadVerzeichnis & LokalDateiname) = False Then
                    My.Computer.Network.DownloadFile(DownloadWebUrl & WebDateiname, DownloadVerzeichnis & LokalDateiname)
                    Dim datei As New FileInfo(DownloadVerzeichnis & LokalDateiname)
                    If datei.Exists Then
                        ' Example: with Dateigröße 1000 and 800 bytes received, the user is asked.
                        ' Yes moves on to the next attempt, No opens DownloadWebUrl and stops with
                        ' False.
                        If datei.Length < Dateigröße Then
                            If MsgBox("Achtung, die Datei: " & datei.Name & " wurde nicht vollständig heruntergeladen!" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                                      "Sollte das Problem auch weiterhin auftreten laden Sie das Update bitte manuell" & Chr(13) & Chr(10) & _
                                      "Möchten Sie es noch einmal Versuchen? <Ja>" & Chr(13) & Chr(10) & _
                                      "oder möchten Sie jetzt die Update Seite aufrufen" & Chr(13) & Chr(10) & _
                                      "und das Update manuell downloaden? <Nein>", MsgBoxStyle.YesNo, "Fehler bei Update Download") = MsgBoxResult.No Then
                                Try
                                    Process.Start(DownloadWebUrl)
                                Catch : End Try
                                Exit For
                            End If
                        Else
                            ' A complete file ends the loop at once. If the file is missing after
                            ' the download, the next attempt follows silently.
                            Func_DateiDownload = True
                            Exit For
                        End If
                    End If
                Else
                    MsgBox("Achtung " & DownloadVerzeichnis & LokalDateiname & " konnte nicht gelöscht werden!", MsgBoxStyle.Exclamation)
                End If
            Next
        Catch ex As Exception
            ' A download exception ends all remaining attempts. The error is shown only when the
            ' update was started by hand, and otherwise the function quietly returns False.
            If UpdateManual = True Then
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End If
        End Try
    End Function
#End Region

#Region "function Func_Zeichenkontrolle"
    ''' <summary>
    ''' prüfen is checked through a late-bound Contains. It is True if any of ! ? &lt; &gt; * / " |
    ''' appears, and a Nothing argument raises an exception.
    ''' </summary>
    Public Function Func_Zeichenkontrolle(ByVal prüfen As Object) As Object
        If prüfen.Contains("!") Or prüfen.Contains("?") Or prüfen.Contains("<") Or prüfen.Contains(">") Or prüfen.Contains("*") Or prüfen.Contains("/") Or prüfen.Contains(Chr(34)) Or prüfen.Contains("|") Then
            Func_Zeichenkontrolle = True
        Else
            Func_Zeichenkontrolle = False
        End If
    End Function
#End Region

#Region "TrayIcon Menü"
    Private Sub AutoBackupStoppenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AutoBackupStoppenToolStripMenuItem.Click
        ' Sets StartTimerStop to False and shows the blue tray icon.
        StartTimerStop = False
        TrayIcon.Icon = My.Resources.AB_blau
    End Sub

    Private Sub AutoBackupKopierenAbbrechenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AutoBackupKopierenAbbrechenToolStripMenuItem.Click
        ' Only sets the KopierenAbbrechen flag on the default CopyBox instance. Nothing here waits
        ' for copying to stop.
        My.Forms.CopyBox.KopierenAbbrechen = True
    End Sub

    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BeendenToolStripMenuItem.Click
        ' Closes the main form through the form's normal closing path.
        Close()
    End Sub

    Private Sub FensterAnzeigenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FensterAnzeigenToolStripMenuItem.Click
        Me.Show()
        Me.Focus()
        ' Switching TopMost on and off brings the window in front of other windows without keeping
        ' it always on top.
        TopMost = True
        TopMost = False
    End Sub

    Private Sub FensterAusblendenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FensterAusblendenToolStripMenuItem.Click
        Me.Hide()
    End Sub

    Private Sub InfoBoxAnzeigenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InfoBoxAnzeigenToolStripMenuItem.Click
        My.Forms.CopyBox.Show()
    End Sub

    Private Sub InfoBoxAusblendenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InfoBoxAusblendenToolStripMenuItem.Click
        My.Forms.CopyBox.Hide()
        ' Unchecking CB_infobox_show keeps the settings tab in step with the hidden box. If the
        ' stored setting differs, Vergleich then reports it as unsaved.
        CB_infobox_show.Checked = False
    End Sub

    Private Sub TrayIcon_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TrayIcon.MouseDoubleClick
        ' Does the same as the "Fenster anzeigen" menu item: show, focus and bring the window to
        ' the front.
        Me.Show()
        Me.Focus()
        TopMost = True
        TopMost = False
    End Sub
#End Region

End Class
