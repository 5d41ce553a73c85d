Imports System.IO

Partial Public Class AutoBackup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the rows held in the parallel Settings_Name, Settings_Dir and Settings_Switch lists
    ''' into the controls, matching each row by control Name. A row whose name fits no control is
    ''' ignored. With no rows at all, defaults are set instead.
    ''' </summary>
    Public Sub Settings_load()
        If Settings_Name.Count > 0 Then
            For list As Integer = 0 To Settings_Name.Count - 1
                If Settings_Name.Item(list) = TB_set_backup_dir1.Name Then
                    ' Text settings take their value from Settings_Dir and checkbox settings from
                    ' Settings_Switch, matching how Setting_save writes each row.
                    TB_set_backup_dir1.Text = Settings_Dir.Item(list)
                End If
                If Settings_Name.Item(list) = TB_set_backup_dir2.Name Then
                    TB_set_backup_dir2.Text = Settings_Dir.Item(list)
                End If
                If Settings_Name.Item(list) = CB_add_backup.Name Then
                    CB_add_backup.Checked = Settings_Switch.Item(list)
                End If
                If Settings_Name.Item(list) = CB_no_gui.Name Then
                    CB_no_gui.Checked = Settings_Switch.Item(list)
                End If
                If Settings_Name.Item(list) = CB_infobox_show.Name Then
                    CB_infobox_show.Checked = Settings_Switch.Item(list)
                End If
                If Settings_Name.Item(list) = CB_start_prog.Name Then
                    CB_start_prog.Checked = Settings_Switch.Item(list)
                End If
                If Settings_Name.Item(list) = CB_update_only.Name Then
                    CB_update_only.Checked = Settings_Switch.Item(list)
                End If
                If Settings_Name.Item(list) = CB_auto_update.Name Then
                    CB_auto_update.Checked = Settings_Switch.Item(list)
                End If
                ' The auto-update row is read twice. Its switch sets the checkbox, and its Dir
                ' column holds the date of the last update check, which Setting_save stores there.
                If Settings_Name.Item(list) = CB_auto_update.Name Then
                    Last_Auto_Update = Settings_Dir.Item(list)
                End If
                If Settings_Name.Item(list) = TB_sec.Name Then
                    TB_sec.Text = Settings_Dir.Item(list)
                End If
                If Settings_Name.Item(list) = CB_new_subdir.Name Then
                    CB_new_subdir.Checked = Settings_Switch.Item(list)
                End If
                If Settings_Name.Item(list) = CB_new_subdir2.Name Then
                    CB_new_subdir2.Checked = Settings_Switch.Item(list)
                End If
            Next
        Else
            ' These defaults apply when no settings rows exist: info box shown, update-only
            ' copying on, automatic update check on, and a 10-second start delay.
            CB_infobox_show.Checked = True
            CB_update_only.Checked = True
            CB_auto_update.Checked = True
            TB_sec.Text = "10"
        End If

        ' Controls that depend on an unchecked option are disabled, so they can't be edited while
        ' the option is off.
        If CB_start_prog.Checked = False Then
            LB_prog.Enabled = False
            TB_prog_name.Enabled = False
            BTN_prog_add.Enabled = False
            BTN_prog_del.Enabled = False
        End If
        If CB_add_backup.Checked = False Then
            TB_set_backup_dir2.Enabled = False
            BTN_search_dir2_backup.Enabled = False
            CB_new_subdir2.Enabled = False
        End If

        Try
            'Prüfung auf gültiges Datum der Letzten Suche
            Dim DateCheck As Date
            ' The conversion throws on text that isn't a date in a form the current culture
            ' accepts. The catch then stores a fixed old date, so the 30-day check in
            ' UpdateStartUpdate treats the update check as overdue.
            DateCheck = CType(Last_Auto_Update, DateTime)
        Catch
            Last_Auto_Update = "01.01.2010"
        End Try
    End Sub

    ''' <summary>
    ''' Checks the inputs, rebuilds the three settings lists from the controls, and hands them to
    ''' write_settings_to_DB. Any failed check shows a message and returns before the lists are
    ''' touched, so nothing is saved.
    ''' </summary>
    Public Sub Setting_save()
        If TB_set_backup_dir1.Text = "" Then
            MsgBox("Das Backup-Zielverzeichnis ist ungültig!", MsgBoxStyle.Critical, "Fehler")
            Exit Sub
        End If
        If CB_add_backup.Checked = True And TB_set_backup_dir2.Text = "" Then
            MsgBox("Das Zusatz-Backup-Zielverzeichnis ist ungültig!", MsgBoxStyle.Critical, "Fehler")
            Exit Sub
        End If
        ' Val reads only the leading number of the text, so "10 s" passes as 10. "abc" gives 0 and
        ' "61" is over the limit, so both are rejected.
        If Val(TB_sec.Text) <= 0 Or Val(TB_sec.Text) > 60 Then
            MsgBox("Die Startverzögerung ist ungültig!" & vbCrLf & "Einstellung: 1 - 60 sec.", MsgBoxStyle.Critical, "Fehler")
            Exit Sub
        End If

        ' The three lists are cleared and refilled together so that one index describes one row:
        ' name, text value and switch. Text rows store False as the switch, and checkbox rows
        ' store Nothing as the text.
        Settings_Name.Clear()
        Settings_Dir.Clear()
        Settings_Switch.Clear()

        ' This row must stay first and the next one second, because StartBackup reads the two
        ' target folders as Settings_Dir(0) and Settings_Dir(1).
        Settings_Name.Add(TB_set_backup_dir1.Name)
        Settings_Dir.Add(TB_set_backup_dir1.Text)
        Settings_Switch.Add(False)

        Settings_Name.Add(TB_set_backup_dir2.Name)
        Settings_Dir.Add(TB_set_backup_dir2.Text)
        Settings_Switch.Add(False)

        Settings_Name.Add(CB_add_backup.Name)
        Settings_Dir.Add(Nothing)
        Settings_Switch.Add(CB_add_backup.Checked)

        Settings_Name.Add(CB_no_gui.Name)
        Settings_Dir.Add(Nothing)
        Settings_Switch.Add(CB_no_gui.Checked)

        Settings_Name.Add(CB_infobox_show.Name)
        Settings_Dir.Add(Nothing)
        Settings_Switch.Add(CB_infobox_show.Checked)

        Settings_Name.Add(CB_start_prog.Name)
        Settings_Dir.Add(Nothing)
        Settings_Switch.Add(CB_start_prog.Checked)

        Settings_Name.Add(CB_update_only.Name)
        Settings_Dir.Add(Nothing)
        Settings_Switch.Add(CB_update_only.Checked)

        Settings_Name.Add(CB_auto_update.Name)
        ' The auto-update row keeps Last_Auto_Update in its text column, and Settings_load reads
        ' it back into the same variable.
        Settings_Dir.Add(Last_Auto_Update)
        Settings_Switch.Add(CB_auto_update.Checked)

        Settings_Name.Add(TB_sec.Name)
        Settings_Dir.Add(TB_sec.Text)
        Settings_Switch.Add(False)

        Settings_Name.Add(CB_new_subdir.Name)
        Settings_Dir.Add(Nothing)
        Settings_Switch.Add(CB_new_subdir.Checked)

        Settings_Name.Add(CB_new_subdir2.Name)
        Settings_Dir.Add(Nothing)
        Settings_Switch.Add(CB_new_subdir2.Checked)

        write_settings_to_DB()
    End Sub

    ''' <summary>
    ''' Copies every checked backup job that is due to the first target folder and, if enabled, to
    ''' the second, while the CopyBox window shows progress. Afterwards it reports a cancel or
    ''' errors, starts the configured programs, and records the run. In automatic mode, with no
    ''' problems, it then closes the form.
    ''' </summary>
    Public Sub StartBackup()
        TrayIcon.Icon = My.Resources.AB_gelb
        InfoBoxAnzeigenToolStripMenuItem.Enabled = True
        AutoBackupKopierenAbbrechenToolStripMenuItem.Enabled = True
        Dim BackupName As String
        Dim BackupDir As String
        ' Today's date as yyyy-MM-dd names the optional subfolder, so every backup made on the
        ' same day goes to the same subfolder.
        Dim SubDir As String = (Date.Today).ToString("yyyy-MM-dd")

        ' Counters and error lists are reset before the first FehlerAuswertung call, so the
        ' statistics cover only this run.
        Statsreset()
        ' This is each job's share of the progress bar. With 4 checked jobs, each adds 25.
        AddwertAnzahl = 100 / CLB_Backup.CheckedItems.Count

        'Aufruf Backup Fenster
        CopyBox.Show()
        ' With the info box option off, the copy window is hidden again right away. Its progress
        ' values are still set during the run.
        If CB_infobox_show.Checked = False Then
            CopyBox.Hide()
        End If
        Me.Hide()
        CopyBox.PBAnzahl.Value = 0

        Call FehlerAuswertung() 'Ergebnisse für Statistik aufnehmen

        'Dateiinformationen zum Backup in Array einlesen
        Call DateiInfosAuswerten(False)

        'ALLE ITEMS abarbeiten bzw. kopieren
        For list As Integer = 0 To CLB_Backup.CheckedItems.Count - 1

            CopyError = False
            ' CheckedIndices maps the position among checked items to the item's index in
            ' CLB_Backup. That index fits the Backup_ lists because AusgabeBackup fills them in
            ' the same order.
            BackupName = Backup_Name.Item(CLB_Backup.CheckedIndices.Item(list))

            ' Lets queued window messages, such as a click on the cancel button, run between jobs.
            Application.DoEvents()
            CopyBox.LBLAppname.Text = BackupName & " ( " & list + 1 & " von " & CLB_Backup.CheckedItems.Count & " )"

            'Auswertung ob Datensicherung bereits abgelaufen ist und durchgeführt werden kann
            If Backup_Date.Item(CLB_Backup.CheckedIndices.Item(list)).AddDays(Backup_Day.Item(CLB_Backup.CheckedIndices.Item(list))) <= Date.Now.Date Then

                'Allgemeines Backup
                Try
                    ' This block runs only when the job's last backup date plus its interval is
                    ' today or earlier. For example, a backup 7 days ago with a 7-day interval
                    ' runs today, while one 6 days ago is skipped.
                    If CB_new_subdir.Checked = True Then
                        ' The optional date subfolder is placed between the target folder and the
                        ' job name.
                        BackupDir = Settings_Dir(0) & "\" & SubDir & "\"
                    Else
                        BackupDir = Settings_Dir(0) & "\"
                    End If
                    ' The third argument is True when the update-only option is off.
                    Call OrdnerCopy(Backup_Dir.Item(CLB_Backup.CheckedIndices.Item(list)), (BackupDir & BackupName), CB_update_only.Checked = False)
                Catch ex As Exception
                    ' A failure is recorded with the job name and source folder, and it sets both
                    ' the run-wide and the per-job error flag. The loop then moves on to the next
                    ' target or job.
                    FehlerArray1.Add(BackupName & " - " & Backup_Dir.Item(CLB_Backup.CheckedIndices.Item(list)) & " - " & ex.Message)
                    Fehler = True
                    CopyError = True
                End Try

                'Zusatz-Backup durchführen ?
                If CB_add_backup.Checked = True Then
                    Try
                        ' The second target uses its own subfolder option but the same job name.
                        If CB_new_subdir2.Checked = True Then
                            BackupDir = Settings_Dir(1) & "\" & SubDir & "\"
                        Else
                            BackupDir = Settings_Dir(1) & "\"
                        End If
                        Call OrdnerCopy(Backup_Dir.Item(CLB_Backup.CheckedIndices.Item(list)), (BackupDir & BackupName), CB_update_only.Checked = False)

                    Catch ex As Exception
                        FehlerArray1.Add(BackupName & " - Zusatz Backup - " & Backup_Dir.Item(CLB_Backup.CheckedIndices.Item(list)) & " - " & ex.Message)
                        Fehler = True
                        CopyError = True
                    End Try
                End If

                ' The job's date moves to today only if both targets succeeded, so a failed job
                ' stays due.
                If CopyError = False Then
                    Backup_Date.Item(CLB_Backup.CheckedIndices.Item(list)) = Date.Now.Date 'aktuelles Datum in Backup Date schreiben
                End If
            End If

            ' The running total is written to the bar only while it is at most 100. With 4 jobs it
            ' reaches 25, 50, 75 and 100.
            PBWertAnzahl = PBWertAnzahl + AddwertAnzahl
            If PBWertAnzahl <= 100 Then
                CopyBox.PBAnzahl.Value = PBWertAnzahl
            End If
            Application.DoEvents()
            Call FehlerAuswertung() 'Ergebnisse für Statistik aufnehmen

            ' Cancel is checked only after a whole job, so the current job always finishes first.
            If CopyBox.KopierenAbbrechen = True Then
                Exit For
            End If

        Next

        ' Both bars are forced to 100 and the cancel button is swapped for the close button,
        ' whether or not the run completed.
        CopyBox.PBAnzahl.Value = 100
        CopyBox.PBMB.Value = 100
        CopyBox.BTNAbbrechen.Enabled = False
        CopyBox.BTNAbbrechen.Visible = False
        CopyBox.BTNClose.Visible = True
        CopyBox.BTNClose.Enabled = True
        ' The green tray icon marks the end. The two one-second pauses, with DoEvents between
        ' them, let the final window state paint before any message appears.
        TrayIcon.Icon = My.Resources.AB_grün
        Threading.Thread.Sleep(1000)
        Application.DoEvents()
        Threading.Thread.Sleep(1000)

        ' A cancel takes precedence over errors. Both cases show the copy window with the number
        ' of files copied, while a clean run closes it after a short pause.
        If CopyBox.KopierenAbbrechen = True Then
            CopyBox.Show()
            MsgBox("Kopieren wurde abgebrochen!" & vbCrLf & "Leider konnten nicht alle Daten gesichert werden" & vbCrLf & "Es wurden " _
                        & AnzahlDateien & " Dateien kopiert", MsgBoxStyle.Exclamation, "Abgebrochen")
        ElseIf Fehler = True Then
            CopyBox.Show()
            MsgBox("Leider konnten nicht alle Daten gesichert werden" & vbCrLf & "Es wurden nur " & AnzahlDateien & " Dateien kopiert" _
                   , MsgBoxStyle.Critical)
        Else
            Threading.Thread.Sleep(2500)
            CopyBox.Close()
        End If
        ' The configured programs start and the run is recorded after every outcome, including a
        ' cancel and errors.
        Call StartProg()
        Call write_lastBackup_to_DB()
        ' Only an automatic run that finished without errors or a cancel closes this form.
        ' Otherwise the window stays open for the user.
        If Automode = True And Fehler = False And CopyBox.KopierenAbbrechen = False Then
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Starts each configured program path in list order, one second apart, but only when the
    ''' option is on and the list isn't empty. A path that fails to start is skipped silently.
    ''' </summary>
    Public Sub StartProg()
        'Starte die definierten Programme
        If Programme_Dir.Count > 0 And CB_start_prog.Checked = True Then
            For list As Integer = 0 To Programme_Dir.Count - 1
                Application.DoEvents()
                Threading.Thread.Sleep(1000)
                Try
                    Process.Start(Programme_Dir.Item(list))
                Catch
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Disables controls that need data until DatenbankInit and the loaded backups enable them
    ''' again. It then records the OS, the bitness and the .NET folder, checks the executable path
    ''' used for autostart, and reads the autostart registry value.
    ''' </summary>
    Public Sub StartUP()
        BTN_restore.Visible = False
        BTN_backup.Enabled = False
        BTN_restore.Enabled = False
        CB_select_all.Enabled = False
        BTN_backup_del.Enabled = False
        TabControl.Enabled = False
        InfoBoxAnzeigenToolStripMenuItem.Enabled = False
        AutoBackupKopierenAbbrechenToolStripMenuItem.Enabled = False
        AutoBackupStoppenToolStripMenuItem.Enabled = False


        'Installierte Windows Version testen und benötigte Windows Version prüfen
        If My.Computer.Info.OSFullName.Contains("Windows XP") Then
            ' Only three OS names are recognized, each by a substring of the full OS name. Any
            ' other name shows an error and asks the form to close.
            WinVer = "Windows XP"
        ElseIf My.Computer.Info.OSFullName.Contains("Vista") Then
            WinVer = "Windows Vista"
        ElseIf My.Computer.Info.OSFullName.Contains("Windows 7") Then
            WinVer = "Windows 7"
        Else
            MsgBox("Diese Windows Version wird nicht unterstützt!" & vbLf _
                   & My.Computer.Info.OSFullName & vbCrLf & "Es wird Windows XP, Windows Vista oder Windows 7 benötigt", MsgBoxStyle.Critical, "Falsche Windows Version")
            Close()
        End If
        'Installierte WindowsTyp 32 oder 64 Bit verifizieren
        If My.Computer.FileSystem.FileExists(Environ("WINDIR") & "\SysWOW64\taskmgr.exe") Then
            ' A 64-bit Windows is assumed when the SysWOW64 folder contains taskmgr.exe.
            OSTyp = "64Bit"
        Else
            OSTyp = "32Bit"
        End If
        'Installierte Net_Framework Version  prüfen
        Dim Verzeichnis As String
        Verzeichnis = Environ("WINDIR") & "\Microsoft.NET\Framework\"
        'Installierte NET_Framework Version ermitteln
        If System.IO.Directory.Exists(Verzeichnis) Then
            ' The subfolder names are sorted as strings and the last one is taken, with the folder
            ' prefix removed. The result is the alphabetically last name, not necessarily the
            ' highest version.
            Dim Versions As String() = Directory.GetDirectories(Verzeichnis)
            Array.Sort(Versions)
            NetVer = Versions(Versions.Length - 1)
            NetVer = NetVer.Remove(0, Verzeichnis.Length)
        End If
        'prüfung ob Datei bzw Tool umbennant ist
        If System.IO.File.Exists(Datenbankpath & My.Application.Info.AssemblyName & ".exe") = True Then
            ' RegParameter holds the full executable path that CB_autostart_CheckedChanged writes
            ' into the Run key. If no executable with the assembly name is found in Datenbankpath,
            ' autostart is turned off and its checkbox is disabled.
            RegParameter = Datenbankpath & My.Application.Info.AssemblyName & ".exe"
        Else
            MsgBox("Das Tool bzw. die Datei " & My.Application.Info.AssemblyName _
                    & ".exe" & " wurde umbenannt!" & vbCrLf & "Leider kann in diesem Fall kein " _
                    & "Autostart konfiguriert werden." & vbCrLf & " " & vbCrLf _
                    & "Autostart Option wird deaktiviert", MsgBoxStyle.Critical, "Dateiname")
            CB_autostart.Enabled = False
            CB_autostart.Checked = False
        End If

        TB_info.Text = My.Resources.InfoText

        'Registry values auslesen und prüfen 
        Call RegKeyauslesen()

    End Sub

    ''' <summary>
    ''' Adds DateiByte, the size of the file just copied, to the run total and refreshes the copy
    ''' window's labels and size bar.
    ''' </summary>
    Public Sub Stats()
        'Variabe AnzahlDateien um eine Datei erhöhen
        AnzahlDateien = AnzahlDateien + 1
        GesamtByte = GesamtByte + DateiByte

        'Statistik ins Formular eintragen
        CopyBox.LBLDateienkopiert.Text = AnzahlDateien & " Dateien kopiert"
        ' Bytes are shown in MB with two decimals, using the current culture's decimal separator.
        ' For example, 5,242,880 bytes gives 5.00.
        CopyBox.LBLMBkopiert.Text = (GesamtByte / 1024 ^ 2).ToString("0.00") & " MB von " & ZuKopierendeMB & " MB kopiert"
        CopyBox.LBLDateiname.Text = "kopiere Datei: " & Dateiname

        ' The percentage is written to the bar only while it is at most 100. For example, 50 MB
        ' copied of 200 MB gives 25.
        If 100 * (GesamtByte / 1024 ^ 2) / ZuKopierendeMB <= 100 Then
            CopyBox.PBMB.Value = 100 * (GesamtByte / 1024 ^ 2) / ZuKopierendeMB
        End If
        ' Turning TopMost on and then off brings the copy window to the front once, without
        ' keeping it above other windows.
        CopyBox.TopMost = True
        CopyBox.TopMost = False
    End Sub

    ''' <summary>
    ''' Clears the error state and every counter so a new run starts from zero. StartBackup calls it
    ''' before its first statistics update.
    ''' </summary>
    Public Sub Statsreset()
        Fehler = False
        FehlerArray1.Clear()
        FehlerArray2.Clear()

        AnzahlDateien = 0          'Anzahl Dateien welche kopiert wurden
        DateiByte = 0 'kopierte Byte Dateigröße
        'Gesamtgröße aller Dateien welche kopiert werden
        GesamtByte = 0
        PBWertAnzahl = 0
        ZuKopierendeMB = 0
    End Sub

    ''' <summary>
    ''' Each tick refreshes the title clock, runs the two checks and drives the start countdown.
    ''' </summary>
    Private Sub Timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer.Elapsed
        Me.Text = "AutoBackup " & Toolversion & " by Renvenor   -   " & Date.Now

        Call Vergleich()
        Call Zeichenkontrolle()

        'Startzeit aktuell runterzählen
        Try
            ' The countdown runs while StartTimer is at least 0 and hasn't been cancelled. With a
            ' 10-second setting it starts at 11, set in AutoBackup_Load, so the button shows 10
            ' first and the backup starts on the 12th tick, when the count reaches -1.
            If (StartTimer > -1) And StartTimerStop = True Then
                StartTimer = StartTimer - 1
                BTN_backup.Text = "Stop Backup (" & StartTimer & ")"
                TrayIcon.Icon = My.Resources.AB_orange
                If StartTimer = -1 Then
                    ' At -1 all jobs are checked and the run is marked automatic, which lets
                    ' StartBackup close the form afterwards. Because StartTimer then stays at -1,
                    ' later ticks take the else branch.
                    CB_select_all.Checked = True
                    Automode = True
                    StartBackup()
                End If

                ' Blinker alternates each tick between orange-red and the normal button color.
                If Blinker = False Then
                    BTN_backup.BackColor = Color.OrangeRed
                    Blinker = True
                ElseIf Blinker = True Then
                    BTN_backup.BackColor = Nothing
                    BTN_backup.UseVisualStyleBackColor = True
                    Blinker = False
                End If
            Else
                ' Without an active countdown, the button returns to its plain caption and style.
                BTN_backup.Text = "Backup"
                BTN_backup.BackColor = Nothing
                BTN_backup.UseVisualStyleBackColor = True
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Checks for a newer version when the automatic check is on and no update has just been
    ''' installed, or when a check is requested manually. UpdateIsRunning is True while this runs.
    ''' </summary>
    Public Sub UpdateStartUpdate()
        UpdateIsRunning = True

        Try
            If (CB_auto_update.Checked = True And UpdateDone = False) Or UpdateManual = True Then
                Dim Tagesdifferenz As Long
                ' This is the number of days since the last check. The automatic check downloads
                ' only from 30 days on, while a manual request always does.
                Tagesdifferenz = DateDiff("d", CType(Last_Auto_Update, DateTime), Date.Today)
                If Tagesdifferenz >= 30 Or UpdateManual = True Then
                    If Func_DateiDownload(Datenbankpath, "version.txt", WebURL, "version.txt", 5) Then
                        Dim WebVersion As String
                        WebVersion = My.Computer.FileSystem.ReadAllText(Datenbankpath & "version.txt")
                        'Tool_Version in Vergleich mit Web Version bringen
                        If New Version(Toolversion.Remove(0, 2)) < New Version(WebVersion.Remove(0, 2)) Then
                            If MsgBox("Achtung Ihre Version von " & My.Application.Info.ProductName & " ist veraltet!" & _
                                      vbCrLf & " " & vbCrLf & _
                                               "Aktuelle Version: " & WebVersion & vbCrLf & _
                                               "Ihre Version: " & Toolversion & vbCrLf & _
                                               " " & vbCrLf & _
                                               "Möchten Sie jetzt Ihre Version updaten?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                ' The form hides before UpdateRunUpdateNow, which closes it after
                                ' launching the batch file.
                                Me.Hide()
                                'Sub starten zum Verbinden und Updaten
                                UpdateRunUpdateNow()
                            End If
                        Else
                            If UpdateManual = True Then
                                MsgBox("Es ist kein Update für das AutoBackup-Tool verfügbar!" _
                                & vbCrLf & "Sie besitzen die aktuelle Version: " & Toolversion, MsgBoxStyle.Information, "Keine Update verfügbar")
                            End If
                            ' Stored settings are loaded into the controls before today's date is
                            ' set, because Settings_load also reads Last_Auto_Update back from the
                            ' lists. Setting_save then saves the date, unless one of its checks
                            ' fails.
                            Settings_load()

                            Last_Auto_Update = Date.Today
                            Setting_save()
                            UpdateManual = False
                        End If
                    End If
                End If

                ' The downloaded version file is removed after each check.
                If System.IO.File.Exists(Datenbankpath & "version.txt") Then
                    System.IO.File.Delete(Datenbankpath & "version.txt")
                End If
            ElseIf UpdateDone = True Then
                UpdateDoneUpdate()
            End If

        Catch ex As Exception
            ' Errors set Fehler. The message appears only for a manual check, so automatic checks
            ' stay silent.
            Fehler = True
            If UpdateManual = True Then
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End If
        End Try

        UpdateIsRunning = False
    End Sub

    ''' <summary>
    ''' Downloads the new executable under a separate name and writes a batch file that swaps it in
    ''' and restarts the tool. It runs the batch file and closes this form so the running executable
    ''' can be renamed.
    ''' </summary>
    Public Sub UpdateRunUpdateNow()
        Try
            ' On a failed download, both temporary files are deleted and the update stops.
            If Not Func_DateiDownload(Datenbankpath, "AutoBackup-update.exe", WebURL, "AutoBackup.exe", 112100) Then
                'Vorgang abgebrochen oder bei Download oder Vergleich ist ein Fehler aufgetreten
                If System.IO.File.Exists(Datenbankpath & "version.txt") Then
                    System.IO.File.Delete(Datenbankpath & "version.txt")
                End If
                If System.IO.File.Exists(Datenbankpath & "AutoBackup-update.exe") Then
                    System.IO.File.Delete(Datenbankpath & "AutoBackup-update.exe")
                End If
                MsgBox("Achtung Fehler bei Update!", MsgBoxStyle.Critical, "Fehler!")
                Exit Sub
            End If
            'Wenn Update.bat noch vorhanden dann löschen (Rest vom vorhergehenden Update)
            If System.IO.File.Exists(Datenbankpath & "Update.bat") Then
                System.IO.File.Delete(Datenbankpath & "Update.bat")
            End If

            Dim BatFile As System.IO.StreamWriter    'Update.bat
            Dim Laufwerk As String
            ' Datenbankpath is split after its first three characters, so "C:\Tools\" gives the
            ' drive "C:\" and the folder "Tools\". Only the folder part is quoted in the batch
            ' lines, so spaces inside it are allowed.
            Laufwerk = Datenbankpath.Remove(3, Datenbankpath.Length - 3)
            Dim Ordnerpfad As String
            Ordnerpfad = Datenbankpath.Remove(0, 3)
            BatFile = New System.IO.StreamWriter(Laufwerk & Ordnerpfad & "update.bat", False)
            BatFile.WriteLine("@echo off")
            BatFile.WriteLine("echo starte Update bitte warten...")
            ' Pinging localhost five times waits roughly four seconds, which gives this process
            ' time to exit before the files are renamed.
            BatFile.WriteLine("ping localhost -n 5 >nul")
            ' The old executable becomes Update.done, which AutoBackup_Load detects at the next
            ' start to set UpdateDone.
            BatFile.WriteLine("ren " & Laufwerk & """" & Ordnerpfad & """" & "AutoBackup.exe Update.done")
            BatFile.WriteLine("ren " & Laufwerk & """" & Ordnerpfad & """" & "AutoBackup-update.exe AutoBackup.exe")
            BatFile.WriteLine("start " & Laufwerk & """" & Ordnerpfad & """" & "AutoBackup.exe")
            ' The batch file deletes itself as its last step.
            BatFile.WriteLine("del " & Laufwerk & """" & Ordnerpfad & """" & "update.bat")
            BatFile.Close()
            Shell(Laufwerk & Ordnerpfad & "update.bat", AppWinStyle.MinimizedFocus)

            Close()

        Catch ex As Exception
            Fehler = True
            If UpdateManual = True Then
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End If
        End Try
    End Sub

End Class
