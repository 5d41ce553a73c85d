' Handles the main form's events. At load it opens or rebuilds the Access database file, fills the
' backup list, the settings lists and the program list from its three tables, and sets the startup
' countdown. Button and checkbox handlers read the form's fields and pass control to shared
' routines that back up, save settings or edit rows. Selection handlers query one row by name and
' copy it into the edit fields. All database access shares one connection con, command DBcmd and
' reader, so each routine opens con, runs one query, closes the reader and closes con before the
' next one can start.
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Win32

Partial Public Class AutoBackup
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' The order of steps matters. DatenbankInit must set the connection string and DatenbankOK
   ''' before LoadTableFromDB runs, because LoadTableFromDB does nothing while DatenbankOK is False.
   ''' Settings_load comes after the settings table has filled the Settings_ lists. StartUpRun stays
   ''' True until Shown, which keeps the subdirectory warnings quiet while saved settings are
   ''' applied to the checkboxes.
   ''' </summary>
   Private Sub AutoBackup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      StartUpRun = True

      Me.Text = "AutoBackup " & Toolversion & " by Renvenor"

      StartUP()

      DatenbankInit()

      'Datenbank füllen
      LoadTableFromDB("backups")
      LoadTableFromDB("settings")
      LoadTableFromDB("programs")

      Settings_load()

      ' The countdown is only armed when at least one backup entry exists, and the menu item to
      ' stop it is enabled with it.
      If CLB_Backup.Items.Count > 0 Then
         StartTimerStop = True
         AutoBackupStoppenToolStripMenuItem.Enabled = True
      End If

      'Ablaufzeit festlegen
      If Val(TB_sec.Text) > 0 And Val(TB_sec.Text) <= 60 Then
         ' A value from 1 to 60 gets one added, so "10" gives 11. Anything else falls back to 11,
         ' including empty or non-numeric text (Val gives 0) and "90".
         StartTimer = Val(TB_sec.Text) + 1
      Else
         StartTimer = 11
      End If

      'prüfen ob noch eine Setup Datei vorhanden ist 
      If File.Exists(Datenbankpath & "Update.done") = True Then
         UpdateDone = True
      End If

      ' The update check runs at startup only when the settings table returned at least one row.
      If Settings_Name.Count > 0 Then
         UpdateStartUpdate()
      End If

   End Sub

   ''' <summary>
   ''' Shown fires after Load has finished, so from here on checkbox changes count as user actions.
   ''' </summary>
   Private Sub AutoBackup_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
      'Window ausblenden
      If CB_no_gui.Checked = True Then Me.Hide()
      StartUpRun = False
   End Sub

   Private Sub BTN_backup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_backup.Click
      ' While the startup countdown is still live, the button only cancels it and switches the
      ' tray icon. Once the countdown is stopped or has run out, the same button starts a backup.
      If StartTimer > -1 And StartTimerStop = True Then

         StartTimerStop = False

         'Icon in der Tray ändern
         TrayIcon.Icon = My.Resources.AB_blau

      Else
         If CLB_Backup.CheckedItems.Count > 0 Then
            StartBackup()
         Else

            'alle auswählen
            CB_select_all.Checked = True

            StartBackup()

            CB_select_all.Checked = False
         End If

      End If
   End Sub

   Private Sub BTN_backup_del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_backup_del.Click
      BackupEintragLöschen()
   End Sub

   Private Sub BTN_check_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_check.Click
      EintragPrüfen()
   End Sub

   Private Sub BTN_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Clear.Click
      clear_fields()
   End Sub

   Private Sub BTN_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_close.Click
      Close()
   End Sub

   Private Sub BTN_info_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_info.Click
      AboutBox.Show()
   End Sub

   Private Sub BTN_prog_add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_prog_add.Click

      ' A path typed by hand is kept. Only an empty field is filled from FileBrowser through Datei
      ' before the row is inserted.
      If TB_prog_name.Text = Nothing Then
         Dim Datei As String = Nothing

         FileBrowser(Datei)

         TB_prog_name.Text = Datei

      End If

      ProgramEintragEinfügen()

   End Sub

   Private Sub BTN_prog_del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_prog_del.Click
      ProgramEintragLöschen()
   End Sub

   Private Sub BTN_prog_dir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

      Dim Datei As String = Nothing

      FileBrowser(Datei)

      TB_prog_name.Text = Datei

   End Sub

   Private Sub BTN_restore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_restore.Click
      MsgBox("Diese Funktion ist noch nicht verfügbar!")
   End Sub

   Private Sub BTN_save_settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_save_settings.Click
      Setting_save()
   End Sub

   Private Sub BTN_search_backup_dir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_search_backup_dir.Click

      Dim BackupDir As String = Nothing

      FolderBrowser(BackupDir, False)

      TB_backup_dir_name.Text = BackupDir

      ' The backup name defaults to the last non-empty path segment, and only when the name field
      ' is empty. For example, "D:\Daten\Fotos\" splits into "D:", "Daten", "Fotos" and "", and
      ' the backwards loop skips the trailing empty piece and takes "Fotos".
      If TB_backup_name.Text = Nothing AndAlso TB_backup_dir_name.Text <> Nothing Then

         Dim DirQuelle As String() = TB_backup_dir_name.Text.Split("\"c)

         For VerzStufe As Int32 = DirQuelle.Count - 1 To 0 Step -1
            If DirQuelle(VerzStufe) <> Nothing Then
               TB_backup_name.Text = DirQuelle(VerzStufe)

               Exit For
            End If

         Next


      End If
   End Sub

   Private Sub BTN_search_dir1_backup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_search_dir1_backup.Click

      Dim BackupDir1 As String = Nothing

      FolderBrowser(BackupDir1, True)
      TB_set_backup_dir1.Text = BackupDir1

   End Sub

   Private Sub BTN_search_dir2_backup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_search_dir2_backup.Click

      Dim BackupDir2 As String = Nothing

      FolderBrowser(BackupDir2, True)
      TB_set_backup_dir2.Text = BackupDir2

   End Sub

   Private Sub BTN_update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_update.Click

      'Durch manuelle Suche oder neue Einstellungen
      UpdateManual = True

      UpdateStartUpdate()
   End Sub

   Private Sub CB_add_backup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_add_backup.CheckedChanged
      If CB_add_backup.Checked = True Then
         TB_set_backup_dir2.Enabled = True
         BTN_search_dir2_backup.Enabled = True
         CB_new_subdir2.Enabled = True

      Else
         TB_set_backup_dir2.Text = Nothing
         TB_set_backup_dir2.Enabled = False
         BTN_search_dir2_backup.Enabled = False
         CB_new_subdir2.Enabled = False
         CB_new_subdir2.Checked = False
      End If
   End Sub

   Private Sub CB_autostart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_autostart.CheckedChanged
      ' The registry is touched only when the checkbox and the Autostart flag disagree. The value
      ' "AutoBackupTool" is written to, or removed from, the current user's Run key with
      ' RegParameter as its data. Success is judged by reading the key back through RegKeyauslesen
      ' and testing RegKey, not by the absence of an exception.
      If CB_autostart.Checked = True And Autostart = False Then

         If MsgBox("Soll der Autostart jetzt eingerichtet werden?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            Try
               AutoBackupRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
               AutoBackupRegKey.SetValue("AutoBackupTool", RegParameter)
            Catch ex As Exception
               MsgBox(ex.Message)
            End Try

            AutoBackupRegKey.Close()

            RegKeyauslesen()

            If RegKey = Nothing Then
               MsgBox("Autostart wurde nicht eingerichtet" & vbCrLf & vbCrLf & "Starten Sie das Tool mit Administratoren Rechten" & vbCrLf & "und versuchen Sie es bitte noch einmal!", MsgBoxStyle.Exclamation, "Fehler")
            Else
               MsgBox("Autostart wurde erfolgreich eingerichtet", MsgBoxStyle.Information, "OK")
            End If

         End If

      ElseIf CB_autostart.Checked = False And Autostart = True Then
         If MsgBox("Soll der Autostart jetzt entfernt werden?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            Try
               AutoBackupRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
               AutoBackupRegKey.DeleteValue("AutoBackupTool")
            Catch ex As Exception
               MsgBox(ex.Message)
            End Try

            AutoBackupRegKey.Close()

            RegKeyauslesen()

            If RegKey = Nothing Then
               MsgBox("Autostart wurde erfolgreich entfernt", MsgBoxStyle.Information, "OK")
            Else
               MsgBox("Autostart wurde nicht entfernt" & vbCrLf & vbCrLf & "Starten Sie das Tool mit Administratoren Rechten" & vbCrLf & "und versuchen Sie es bitte noch einmal!", MsgBoxStyle.Exclamation, "Fehler")
            End If

         End If
      End If

      'prüfen ob Autostart momentan aktiv ist
      RegKeyauslesen()

   End Sub

   Private Sub CB_new_subdir_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_new_subdir.CheckedChanged

      ' The warning appears only for changes the user makes; during load StartUpRun is True and
      ' suppresses it.
      If CB_new_subdir.Checked = True And StartUpRun = False Then
         MsgBox("Warnung: Bei jedem Backup wird nun ein neuer Unterordner angelegt!" & vbCrLf & "Durch diese Option wird mehr Speicherplatz benötigt!", MsgBoxStyle.Exclamation, "Warnung")
      End If

   End Sub

   Private Sub CB_new_subdir2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_new_subdir2.CheckedChanged
      If CB_new_subdir2.Checked = True And StartUpRun = False Then
         MsgBox("Warnung: Bei jedem Backup wird nun ein neuer Unterordner angelegt!" & vbCrLf & "Durch diese Option wird mehr Speicherplatz benötigt!", MsgBoxStyle.Exclamation, "Warnung")
      End If
   End Sub

   Private Sub CB_select_all_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_select_all.CheckedChanged

      ' Every item is set explicitly and the caption switches between "Aufheben" and "Alle
      ' Wählen". BTN_backup and clear_fields rely on this handler to check or uncheck the whole
      ' list.
      If CB_select_all.Checked = True Then
         For zaehler As Int32 = 0 To CLB_Backup.Items.Count - 1
            CLB_Backup.SetItemCheckState(zaehler, CheckState.Checked)
         Next
         CB_select_all.Text = ("Aufheben")
      Else
         For zaehler As Int32 = 0 To CLB_Backup.Items.Count - 1
            CLB_Backup.SetItemCheckState(zaehler, CheckState.Unchecked)
         Next
         CB_select_all.Text = ("Alle Wählen")
      End If

   End Sub

   Private Sub CB_start_prog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB_start_prog.CheckedChanged
      ' The program list and its controls are usable only while the start-program option is
      ' checked.
      If CB_start_prog.Checked = True Then
         LB_prog.Enabled = True
         TB_prog_name.Enabled = True
         BTN_prog_add.Enabled = True
         BTN_prog_del.Enabled = True
      Else
         LB_prog.Enabled = False
         TB_prog_name.Enabled = False
         BTN_prog_add.Enabled = False
         BTN_prog_del.Enabled = False
      End If
   End Sub

   Private Sub CLB_Backup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CLB_Backup.SelectedIndexChanged
      ' Fields are loaded only while the backups tab (index 1) is active.
      Dim Auswahl As Int32 = TabControl.SelectedIndex

      Select Case Auswahl
         Case 1
            ' FreigabeVergleich is False while the fields are being overwritten and turns True
            ' only once the Temp copies match them.
            FreigabeVergleich = False

            If CLB_Backup.SelectedIndex >= 0 Then
               Try
                  con.Open()

                  ' Backup_Name(i) matches the list item i because AusgabeBackup fills both in the
                  ' same loop. The name is re-encoded with "##39##" so it matches the stored form.
                  DBcmd.CommandText = "select * from backups where backupname = '" & Backup_Name(CLB_Backup.SelectedIndex).ToString.Replace("'", "##39##") & "'"
                  reader = DBcmd.ExecuteReader
                  reader.Read()
                  TB_backup_name.Text = reader("backupname").ToString.Replace("##39##", "'")
                  TB_backup_dir_name.Text = reader("backupdir").ToString.Replace("##39##", "'")
                  ' Concatenating with "" turns a DBNull date into an empty string instead of
                  ' throwing.
                  TB_backup_last_backup.Text = "" & reader("lastbackup")
                  TB_backup_days.Text = reader("days")
                  reader.Close()


               Catch ex As Exception
                  MsgBox(ex.Message)
               End Try

               con.Close()

               ' An empty or missing last-backup date is replaced by a fixed old date, so CDate
               ' succeeds and the next backup comes out as today.
               If TB_backup_last_backup.Text = Nothing Then
                  TB_backup_last_backup.Text = AltesBackupDatum
               End If

               Dim Datumsvergleich As Date = CDate(TB_backup_last_backup.Text)

               ' The next date is the last date plus the interval, but never earlier than today.
               ' With a last backup on 1 March, 7 days and today 20 March, 8 March has passed and
               ' the field shows 20 March. If today were 5 March, it would show 8 March.
               If Datumsvergleich.AddDays(CInt(TB_backup_days.Text)) < Date.Now.Date Then
                  TB_backup_next.Text = CStr(Date.Now.Date)
               Else

                  TB_backup_next.Text = CStr(CDate(TB_backup_last_backup.Text).AddDays(CInt(TB_backup_days.Text)))

               End If

               ' These copies keep the values as loaded, so later edits in the fields can be
               ' compared against them.
               TempBackupName = TB_backup_name.Text
               TempBackupDir = TB_backup_dir_name.Text
               TempLastBackup = TB_backup_last_backup.Text
               TempBackupDay = TB_backup_days.Text

               BTN_backup_del.Enabled = True

               FreigabeVergleich = True
            End If
            If CLB_Backup.SelectedIndex < 0 Then

               BTN_backup_del.Enabled = False

            End If
      End Select
   End Sub

   Private Sub LB_prog_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LB_prog.SelectedIndexChanged

      ' Programme_Name is indexed like LB_prog because AusgabeProgramme fills both in the same
      ' loop.
      If LB_prog.SelectedIndex >= 0 Then
         Try
            con.Open()

            DBcmd.CommandText = "select * from programs where programname = '" & Programme_Name(LB_prog.SelectedIndex).Replace("'"c, "##39##") & "'"
            reader = DBcmd.ExecuteReader
            reader.Read()
            TB_prog_name.Text = reader("programdir").Replace("##39##", "'"c)
            reader.Close()

         Catch ex As Exception
            MsgBox(ex.Message)
         End Try

         con.Close()
      End If
   End Sub

   Private Sub TabControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged

      ' Opening the backups or settings tab stops the startup countdown, and the settings tab also
      ' reapplies the stored settings to its controls.
      Select Case TabControl.SelectedIndex
         Case 1 'Backups
            StartTimerStop = False
         Case 2
            StartTimerStop = False
            Settings_load()
      End Select

   End Sub

   ''' <summary>
   ''' The file counts as usable only if it exists and is larger than Datenbanksize. Otherwise NoDB
   ''' takes over, may recreate the file and then calls back into this method. After a recreation
   ''' createDB is True, so a second failure makes NoDB show an error and stop instead of asking
   ''' again.
   ''' </summary>
   Public Sub DatenbankInit()
      'Pfad für die Datenbank festlegen
      Dim NewDatenbank As New FileInfo(Datenbankpath & DatenbankName)

      If NewDatenbank.Exists Then
         'Datenbank vorhanden
         If NewDatenbank.Length > Datenbanksize Then
            'Datenbank OK
            con.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Datenbankpath & DatenbankName
            DBcmd.Connection = con
            DatenbankOK = True
            TabControl.Enabled = True


         Else
            'Datenbank Fehler
            Call NoDB()
         End If
      Else
         'Datenbank nicht vorhanden
         Call NoDB()
      End If

   End Sub

   ''' <summary>
   ''' The method opens con, sets the select for the table and hands over to the matching Ausgabe
   ''' routine, which runs DBcmd. con is closed afterwards even when an error was shown. The table
   ''' name is concatenated directly into the query, so only the three names in the Select Case are
   ''' meaningful.
   ''' </summary>
   Public Sub LoadTableFromDB(ByVal Table As String)

      If DatenbankOK = True Then

         Try
            'Datenbankverbindung herstellen
            con.Open()

            DBcmd.CommandText = "select * from " & Table

            Select Case Table
               Case "backups"

                  AusgabeBackup()

               Case "settings"

                  AusgabeSettings()

               Case "programs"

                  AusgabeProgramme()

               Case Else
                  MsgBox("Unbekannte Tabelle!")
            End Select

         Catch ex As Exception
            MsgBox(ex.Message)
         End Try
         'Datenbankverbindung schließen
         con.Close()
      End If
   End Sub

   ''' <summary>
   ''' The list box and the four Backup_ lists are cleared and refilled row by row, so one index
   ''' addresses the same entry in all of them. The backup, restore and select-all controls are
   ''' enabled only when at least one row came back.
   ''' </summary>
   Public Sub AusgabeBackup()

      reader = DBcmd.ExecuteReader

      CLB_Backup.Items.Clear()

      Backup_Name.Clear()
      Backup_Dir.Clear()
      Backup_Date.Clear()
      Backup_Day.Clear()

      Do While reader.Read()

         CLB_Backup.Items.Add(reader("backupname").ToString.Replace("##39##", "'"))

         Backup_Name.Add(reader("backupname").ToString.Replace("##39##", "'"))
         Backup_Dir.Add(reader("backupdir").ToString.Replace("##39##", "'"))
         ' A missing last-backup date counts as AltesBackupDatum, as when picking the entry.
         Backup_Date.Add(If(IsDBNull(reader("lastbackup")), CDate(AltesBackupDatum), reader("lastbackup")))
         Backup_Day.Add(reader("days"))
      Loop

      reader.Close()
      If CLB_Backup.Items.Count > 0 Then
         BTN_backup.Enabled = True
         BTN_restore.Enabled = True
         CB_select_all.Enabled = True
      Else
         BTN_backup.Enabled = False
         BTN_restore.Enabled = False
         CB_select_all.Enabled = False
      End If

   End Sub

   ''' <summary>
   ''' Settings values are stored as read, with no "##39##" decoding. The three lists stay
   ''' index-aligned because each row adds one value to each.
   ''' </summary>
   Public Sub AusgabeSettings()

      reader = DBcmd.ExecuteReader

      Settings_Name.Clear()
      Settings_Dir.Clear()
      Settings_Switch.Clear()

      Do While reader.Read()

         Settings_Name.Add(reader("name"))
         Settings_Dir.Add(reader("dir"))
         Settings_Switch.Add(reader("switch"))


      Loop

      reader.Close()

   End Sub

   ''' <summary>
   ''' The program list box and both Programme_ lists are rebuilt together, so they stay in the same
   ''' order.
   ''' </summary>
   Public Sub AusgabeProgramme()

      reader = DBcmd.ExecuteReader

      LB_prog.Items.Clear()
      Programme_Name.Clear()
      Programme_Dir.Clear()

      Do While reader.Read()

         LB_prog.Items.Add(reader("programname").ToString.Replace("##39##", "'"))
         Programme_Name.Add(reader("programname").ToString.Replace("##39##", "'"))
         Programme_Dir.Add(reader("programdir").ToString.Replace("##39##", "'"))

      Loop

      reader.Close()

   End Sub

   Public Sub NoDB()


      ' createDB is True only after a recreation attempt, which ends the DatenbankInit/NoDB cycle
      ' instead of offering to recreate again.
      If createDB = True Then
         MsgBox("Leider konnte keine neue Datenbank erstellt werden", MsgBoxStyle.Critical)
      Else
         If MsgBox("Auf die Datenbank konnte nicht zugegriffen werden." & vbCrLf & "Evtl ist die Datenbank beschädigt oder nicht vorhanden!" & vbCrLf & vbCrLf & "Soll die Datenbank jetzt neu erstellt werden ?" & vbCrLf, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Achtung") = MsgBoxResult.Yes Then
            Call Datenbank_und_Tabelle_erstellen()
         End If

         ' DatenbankInit runs again even after a No answer, so a refusal leads back here through
         ' the prompt.
         Call DatenbankInit()
      End If


   End Sub

   ''' <summary>
   ''' The old file is removed, a new empty database is created through ADOX.Catalog, and the three
   ''' tables are then made with DDL over a fresh OleDbConnection. createDB is set at the end
   ''' whatever happened, so the next NoDB call reports a failure instead of prompting.
   ''' </summary>
   Public Sub Datenbank_und_Tabelle_erstellen()

      'prüfen ob eine alte Datenbank vorhanden ist und sie löschen
      If File.Exists(Datenbankpath & DatenbankName) = True Then
         ' A locked file stays, and the check below reports it.
         Try
            File.Delete(Datenbankpath & DatenbankName)
         Catch
         End Try
      End If

      If File.Exists(Datenbankpath & DatenbankName) = False Then

         Dim catObj

         ' Create a new Access database
         Try
            catObj = CreateObject("ADOX.Catalog")
            catObj.create("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Datenbankpath & DatenbankName)
         Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Fehler bei Datenbank anlegen")
         End Try

         Try
            Dim myConn As New OleDbConnection _
             ("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Datenbankpath & DatenbankName)
            myConn.Open()

            ' create the Table
            Dim strCreateTable As String

            ' Each table keys on its name column, so two entries with the same name cannot both be
            ' stored. days defaults to 1 when an insert leaves it out.
            Try
               'anlegen der Tabellen backups
               strCreateTable = "CREATE TABLE backups " & _
                  "(backupname     Text(255) NOT NULL PRIMARY KEY, " & _
                  "backupdir      Text(255) NOT NULL, " & _
                  "lastbackup     Date, " & _
                  "days           Int DEFAULT 1 )"

               Dim myCmd As New OleDbCommand(strCreateTable, myConn)
               myCmd.ExecuteNonQuery()


               'anlegen der Tabellen settings
               strCreateTable = "CREATE TABLE settings " & _
                  "(name     Text(255) NOT NULL PRIMARY KEY, " & _
                  "dir      Text(255) NOT NULL, " & _
                  "switch   Bit )"

               Dim myCmd2 As New OleDbCommand(strCreateTable, myConn)
               myCmd2.ExecuteNonQuery()

               'anlegen der Tabellen programs
               strCreateTable = "CREATE TABLE programs " & _
                  "(programname     Text(255) NOT NULL PRIMARY KEY, " & _
                  "programdir      Text(255) NOT NULL )"

               Dim myCmd3 As New OleDbCommand(strCreateTable, myConn)
               myCmd3.ExecuteNonQuery()


            Catch ex As Exception
               MsgBox(ex.Message)
            End Try

            myConn.Close()

         Catch ex As Exception
            MsgBox(ex.Message)
         End Try


      Else
         MsgBox("Die beschädigte Datenbank konnte nicht entfernt werden!", MsgBoxStyle.Critical)
      End If

      createDB = True
   End Sub

   Public Sub clear_fields()
      TB_backup_name.Text = ""
      TB_backup_dir_name.Text = ""
      TB_backup_last_backup.Text = ""
      TB_backup_next.Text = ""
      TB_backup_days.Text = ""

      ' Deselecting runs the selection handler, which disables the delete button on the backups
      ' tab.
      CLB_Backup.SelectedIndex = -1

      ' Checking and then unchecking forces CheckedChanged to run the uncheck loop. Setting
      ' Checked to False alone would raise no event if the box was already unchecked.
      CB_select_all.Checked = True
      CB_select_all.Checked = False

   End Sub

   ''' <summary>
   ''' Adds the sizes of all files under Quelle to DateiByte, recursing into each subfolder.
   ''' DateiByte is never reset here, so the caller must zero it before the first call. A folder
   ''' whose files can't be listed sets Fehler and records the message in FehlerArray1. A folder
   ''' whose subfolders can't be listed is skipped without a record.
   ''' </summary>
   Public Sub DateiInfoAuswerten(ByVal Quelle As String)

      Dim Verzeichnis As New DirectoryInfo(Quelle)
      Try
         For Each Datei As FileInfo In Verzeichnis.GetFiles()
            DateiByte = DateiByte + Datei.Length
         Next

      Catch ex As Exception
         Fehler = True
         FehlerArray1.Add(ex.Message)
      End Try

      ' DoEvents is called once per folder so the form keeps responding during a long walk.
      Application.DoEvents()

      Try
         For Each Unterverzeichnis As DirectoryInfo In Verzeichnis.GetDirectories()
            DateiInfoAuswerten(Unterverzeichnis.FullName)
         Next
      Catch ex As Exception

      End Try

   End Sub

End Class
