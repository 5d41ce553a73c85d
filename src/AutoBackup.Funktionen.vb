' These are the AutoBackup form's working routines. They work out how much data the due backup
' entries hold, and they maintain the backups and programs tables through the shared OLE DB
' connection con and command DBcmd. They also copy folder trees recursively, show the collected
' errors in the CopyBox list, and read the autostart entry from the registry. Every database write
' opens con, runs one SQL string, closes con, resets the input fields and reloads the table with
' LoadTableFromDB. Before text goes into SQL, each single quote is replaced by the marker ##39##,
' and lookups by name apply the same replacement so they match the stored text. Copy errors go to
' FehlerArray1 for folders and FehlerArray2 for files, and FehlerAuswertung later turns them into
' the visible log.
Imports System.IO
Imports System.Data.OleDb
Imports Microsoft.Win32

Partial Public Class AutoBackup
    Inherits Form

#Region " -------------------- Variablen definieren -------------------- "

    'Hier sind Daten Array zum Sammeln von Fehlern

    'Variablen für Registry

#End Region

#Region " -------------------- Backup Funktionen -------------------- "


    ''' <summary>
    ''' Adds up the data of every checked entry that is due by calling DateiInfoAuswerten on it.
    ''' Afterwards it reads DateiByte as the total size, shows the planned MB, resets the progress
    ''' counters for the copy run and rebuilds the error log.
    ''' </summary>
    Public Sub DateiInfosAuswerten(ByVal Restore As Boolean)
        Dim aktuelle_Backup_Zeile As String = Nothing
        Dim index As Integer
        Dim ex As Exception

        My.Forms.CopyBox.LBFehler.Items.Add("Betriebssystem: " & WinVer & " " & OSTyp & " | .Net Framework: " & NetVer)
        My.Forms.CopyBox.LBFehler.Items.Add("zu kopierende Daten werden berechnet...")

        Try
            ' CheckedIndices maps a position among the checked items to the row index used in the
            ' parallel lists Backup_Name, Backup_Dir, Backup_Date and Backup_Day.
            For index = 0 To CLB_Backup.CheckedItems.Count - 1
                ' An entry is due when its last backup date plus its interval in days is today or
                ' earlier. For example, a last backup on the 1st with 7 days becomes due from the
                ' 8th on.
                If Backup_Date(CLB_Backup.CheckedIndices(index)).AddDays(Backup_Day(CLB_Backup.CheckedIndices(index))) <= DateTime.Now.Date Then
                    aktuelle_Backup_Zeile = Backup_Name(CLB_Backup.CheckedIndices(index))
                    ' Lets the form repaint while large folders are being measured.
                    Application.DoEvents()
                    If Restore = False Then
                        DateiInfoAuswerten(Backup_Dir(CLB_Backup.CheckedIndices(index)))
                    Else
                        'Hier wird als Quell-Verzeichnis das Verzeichnis, indem die Programm-Einstellungen liegen verwendet,
                        'damit die bei dem Klick auf "Programm kopieren" nicht die Einstellungen ihre Daten überschreiben
                        DateiInfoAuswerten(Settings_Dir(0) & "\" & aktuelle_Backup_Zeile)
                    End If
                End If
            Next
        Catch ex
            ' One exception ends the loop, so the remaining entries are not measured. The logged
            ' name is the entry that was handled last.
            FehlerArray1.Add(aktuelle_Backup_Zeile & " - Daten berechnen " & ex.Message)
        End Try

        If CB_add_backup.Checked = True Then
            ' The MB figure is doubled when CB_add_backup is checked. For example, 52428800 bytes
            ' / 1048576 gives 50.00 MB, which is shown as 100.00.
            ZuKopierendeMB = (DateiByte / 1048576.0 * 2).ToString("0.00")
        Else
            ZuKopierendeMB = (DateiByte / 1048576.0).ToString("0.00")
        End If

        ' The counters go back to zero only after the total has been taken, so the label below
        ' starts at "0.00 MB von X MB kopiert".
        DateiByte = 0
        GesamtByte = 0
        PBWertAnzahl = 0

        My.Forms.CopyBox.LBLMBkopiert.Text = (GesamtByte / 1048576.0).ToString("0.00") & " MB von " & ZuKopierendeMB & " MB kopiert"

        ' FehlerAuswertung clears the list first, so the two lines added at the start are replaced
        ' by its header.
        FehlerAuswertung()
    End Sub


    '-- Einträge in meiner Liste hinzufügen, löschen, editieren

    Public Sub BackupEintragÄndern()

        ' The row to update is found by the old name held in Backup_Name at the selected index, so
        ' renaming works, but an entry must be selected in CLB_Backup.
        If TB_backup_name.Text = "" Then
            MsgBox("Bitte einen Datensatz auswählen ")
            Exit Sub
        End If

        ' The interval is raised to at least 1 day, an empty last-backup date becomes
        ' AltesBackupDatum, and a future one is cut back to today before saving.
        If Val(TB_backup_days.Text) < 1 Then
            ' Val returns 0 for text that is not a number, so an interval like "abc" is stored as
            ' 1.
            TB_backup_days.Text = 1
        End If

        If TB_backup_last_backup.Text = Nothing Then
            TB_backup_last_backup.Text = AltesBackupDatum
        ElseIf CDate(TB_backup_last_backup.Text) > DateTime.Now.Date Then
            TB_backup_last_backup.Text = DateTime.Now.Date
        End If

        Try
            con.Open()
            ' The date is put into the SQL as text in the current culture's format. Val drops
            ' trailing text, so "7 Tage" is stored as 7.
            DBcmd.CommandText = "update backups set backupname = '" & _
                TB_backup_name.Text.Replace("'", "##39##") & _
                "', backupdir = '" & TB_backup_dir_name.Text.Replace("'", "##39##") & _
                "', lastbackup = '" & CDate(TB_backup_last_backup.Text) & _
                "', Days = " & Val(TB_backup_days.Text) & _
                " where backupname = '" & Backup_Name(CLB_Backup.SelectedIndex).ToString.Replace("'", "##39##") & "'"
            DBcmd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' The connection is closed whether or not the command failed, so the next write can open
        ' it again.
        con.Close()
        clear_fields()
        LoadTableFromDB("backups")

    End Sub

    Public Sub BackupEintragEinfügen()

        If TB_backup_name.Text = "" Then
            MsgBox("Bitte geben Sie einen Datensatz ein")
            Exit Sub
        End If

        If Val(TB_backup_days.Text) < 1 Then
            TB_backup_days.Text = 1
        End If

        Try
            con.Open()

            ' A new entry gets a fixed last-backup date in the past, so it is due on its first
            ' run.
            DBcmd.CommandText = "insert into backups (backupname, backupdir, lastbackup, days) values ('" & _
                TB_backup_name.Text.Replace("'", "##39##") & _
                "', '" & TB_backup_dir_name.Text.Replace("'", "##39##") & _
                "', '" & CDate("01.01.2010") & _
                "', " & Val(TB_backup_days.Text) & _
                ")"
            DBcmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        con.Close()

        clear_fields()
        LoadTableFromDB("backups")

    End Sub


    Public Sub BackupEintragLöschen()

        If TB_backup_name.Text = "" Then
            MsgBox("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        ' Answering No leaves the table untouched. Deletion matches the stored name of the
        ' selected entry, not the text in the box.
        If MsgBox("Wollen Sie den ausgewählten Datensatz wirklich löschen?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
            Exit Sub
        End If
        Try
            con.Open()

            DBcmd.CommandText = "delete from backups where backupname = '" & _
                Backup_Name(CLB_Backup.SelectedIndex).Replace("'"c, "##39##") & "'"
            DBcmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        con.Close()

        clear_fields()
        LoadTableFromDB("backups")

    End Sub

    ''' <summary>
    ''' Validates the entry fields in order and stops at the first failure with a message. It then
    ''' either saves changes to the selected entry or inserts a new one after checking for
    ''' duplicates.
    ''' </summary>
    Public Sub EintragPrüfen()


        If TB_backup_name.Text = "" Then
            MsgBox("Bitte geben Sie einen Namen an!", MsgBoxStyle.Information)
            Exit Sub
        ElseIf TB_backup_dir_name.Text = "" Then
            MsgBox("Bitte geben Sie einen Quell-Ordner ein!", MsgBoxStyle.Information)
            Exit Sub
        ElseIf Directory.Exists(TB_backup_dir_name.Text) = False Then
            MsgBox("Der eingegebene Quell-Ordner konnte nicht gefunden werden!" & vbNewLine & TB_backup_dir_name.Text, MsgBoxStyle.Critical, "Fehler")
            Exit Sub
        End If
        '(letztes Backup kann niemals größer als heute sein)
        If TB_backup_last_backup.Text <> "" Then
            Try
                ' An unreadable date does not stop validation. The field is set to today and the
                ' checks go on.
                If CDate(TB_backup_last_backup.Text) > DateTime.Now.Date Then
                    MsgBox("Das Datum des letzten Backups darf nicht in der Zukunft liegen!")
                    Exit Sub
                End If
            Catch
                MsgBox("Das eingegebene Datum ist ungültig!" & vbNewLine & _
                        "Es wurde folgendes Datum " & DateTime.Now.Date & " eingesetzt.")
                TB_backup_last_backup.Text = (DateTime.Now.Date)
            End Try
        End If

        ' An empty interval defaults to 1 day.
        If TB_backup_days.Text = "" Or TB_backup_days.Text = Nothing Then
            TB_backup_days.Text = 1 'standard wert, damit jeden tag das backup gemacht werden kann
        End If

        ' After defaulting, the interval must be between 1 and 120. For example, "0" and "121" are
        ' rejected.
        If Val(TB_backup_days.Text) <= 0 Or Val(TB_backup_days.Text) > 120 Then
            MsgBox("Bitte geben Sie einen gültigen Backup Intervall ein!")
            Exit Sub
        End If

        ' When EintragChanged is set and the user saves, the flag is cleared and the check button
        ' gets its normal colour back.
        If EintragChanged = True Then
            If MsgBox("Die Änderungen sind OK!" & vbNewLine & "Möchten Sie jetzt die Änderung in der Datenbank abspeichern?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Änderungen OK") = MsgBoxResult.Yes Then
                BackupEintragÄndern()
                EintragChanged = False
                BTN_check.BackColor = Color.Empty
                BTN_check.UseVisualStyleBackColor = True
            End If
        Else
            ' No selected entry means the fields describe a new backup, so duplicates are checked
            ' before inserting.
            If CLB_Backup.SelectedIndex < 0 Then
                'wird anhand der Namen überprüfen, ob der (Dir/Name) bereits onhanden ist.
                Dim Exist_Dir, Exist_Name As Boolean
                Exist_Name = False
                Exist_Dir = False
                For i As Integer = 0 To Backup_Name.Count - 1
                    ' Names are compared without regard to case, so "Fotos" clashes with "fotos".
                    If Backup_Name(i).ToLower = TB_backup_name.Text.ToLower Then
                        Exist_Name = True
                    End If
                    ' The match is a substring test on lowercase paths ending in a backslash, so
                    ' entering C:\Daten is reported as in use when an entry for C:\Daten\Fotos
                    ' already exists, and C:\Daten\Foto is not.
                    If (Backup_Dir(i).tolower & "\").contains(TB_backup_dir_name.Text.ToLower.TrimEnd("\"c) & "\") Then
                        Exist_Dir = True
                    End If
                Next

                ' A name clash is reported before a folder clash. Only one message is shown.
                If Exist_Name = True Then
                    MsgBox("Der eingegebene Name wird bereits verwendet!", MsgBoxStyle.Critical, "Name wird bereits verwendet")
                ElseIf Exist_Dir = True Then
                    MsgBox("Das eingegebene Verzeichnis wird bereits verwendet!", MsgBoxStyle.Critical, "Verzeichnis wird bereits verwendet")
                ElseIf MsgBox("Die neuen Eingaben sind OK!" & vbNewLine & "Möchten Sie den neuen Datensatz jetzt in der Datenbank abspeichern?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Neue Eingabe OK") = MsgBoxResult.Yes Then
                    BackupEintragEinfügen()
                End If
            Else
                ' A selected entry with no recorded change needs nothing saved.
                MsgBox("Die Eingaben sind OK!" & vbNewLine & "Keine Änderungen gefunden!", MsgBoxStyle.Information, "Eingabe OK")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the CopyBox list as a header, the FehlerArray1 entries, then the FehlerArray2
    ''' entries and an end marker. The arrays are not cleared here, so each call shows every error
    ''' collected so far.
    ''' </summary>
    Public Sub FehlerAuswertung()
        Dim index, index2 As Integer

        My.Forms.CopyBox.LBFehler.Items.Clear()
        My.Forms.CopyBox.LBFehler.Items.Add("Betriebssystem: " & WinVer & " - " & OSTyp & " | .Net Framework: " & NetVer)
        My.Forms.CopyBox.LBFehler.Items.Add("Fehler-Log:")

        For index = 0 To FehlerArray1.Count - 1
            My.Forms.CopyBox.LBFehler.Items.Add(FehlerArray1.Item(index))
        Next
        For index2 = 0 To FehlerArray2.Count - 1
            My.Forms.CopyBox.LBFehler.Items.Add(FehlerArray2.Item(index2))
        Next
        My.Forms.CopyBox.LBFehler.Items.Add("Fehler-Log-Ende")

    End Sub

#End Region

#Region " -------------------- Programm Funktionen -------------------- "

    ''' <summary>
    ''' Path is set only when the user confirms, otherwise the caller's value stays. The filter
    ''' starts on .exe files.
    ''' </summary>
    Public Sub FileBrowser(ByRef Path As Object)
        Dim OpD As New OpenFileDialog

        With OpD
            .Filter = "Anwendungen (*.exe)|*.exe|Anwendungen (*.com)|*.com|Alle Dateien (*.*)|*.*"
            .Title = "Bitte Programm wählen"
            .FilterIndex = 1
        End With

        If OpD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Path = OpD.FileName
        End If

    End Sub

    ''' <summary>
    ''' NewFolderButton decides whether the dialog offers to create a folder. Browsing starts at the
    ''' computer root.
    ''' </summary>
    Public Sub FolderBrowser(ByRef Verzeichnis As String, ByVal NewFolderButton As Boolean)
        Dim FoBr As New FolderBrowserDialog

        With FoBr
            .Description = "Bitte geben Sie den Quell Ordner an"
            .ShowNewFolderButton = False
            .RootFolder = Environment.SpecialFolder.MyComputer
            .ShowNewFolderButton = NewFolderButton
        End With
        If FoBr.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' On cancel Verzeichnis keeps its previous value.
            ' The program's paths use backslashes, which a dialog off Windows does not give.
            Verzeichnis = FoBr.SelectedPath.Replace(Path.DirectorySeparatorChar, "\"c)
        End If
        FoBr.Dispose()
    End Sub


    'Sub zum ordner kopieren
    Public Sub OrdnerCopy(ByVal Quelle As String, ByVal Ziel As String, ByVal Ueberschreiben As Boolean)
        ' Copies the files of Quelle into Ziel, creating Ziel if needed, then calls itself for
        ' each subfolder with Ziel\name as the target. Every failure sets Fehler and CopyError and
        ' logs a message, and file errors do not stop the remaining files.
        Dim sourcedir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(Quelle)
        Dim Datei As System.IO.FileInfo
        Dim currentdir As System.IO.DirectoryInfo
        'Quellordner überprüfen ob der exisitiert
        Try
            If Directory.Exists(Quelle) = False Then
                FehlerArray1.Add("-DIR- " & Quelle & " wurde nicht gefunden!")
                Fehler = True
                CopyError = True
                Exit Sub
            End If
        Catch ex As Exception
            FehlerArray1.Add("-DIR- " & ex.Message)
            Fehler = True
            CopyError = True
            Exit Sub
        End Try

        'Ziel überprüfen ob schon exisitert; falls nicht neu anlegen
        Try
            If System.IO.Directory.Exists(Ziel) = False Then
                System.IO.Directory.CreateDirectory(Ziel)
            End If
        Catch ex As Exception
            Fehler = True
            CopyError = True
            FehlerArray1.Add("-DIR- " & ex.Message)
            Exit Sub
        End Try

        'Alle Files im Ordner das überrgebenene aufrufen und in Ziel kopieren
        Try
            ' Dateiname and DateiByte are set per file before Stats runs, so they always describe
            ' the current file.
            For Each Datei In sourcedir.GetFiles

                'Hier wird die Datei angegeben, die aktuell kopiert wird. -> GUI
                Dateiname = Datei.Name
                'Hier wird die Potenzielle kopier Groeße -> GUI gesammelt.
                DateiByte = Datei.Length

                'Überprüft ob auf stop geklickt wurde!
                If My.Forms.CopyBox.KopierenAbbrechen = True Then
                    ' Exit Sub leaves only this recursion level. The parent goes on to its next
                    ' subfolder, which creates its target folder and stops again at its first
                    ' file.
                    Exit Sub
                End If

                'überprüfen ob eine Datei im Ziel mit dem selben Namen existiert
                'und deren Attribute auf Normal setzen (z.B. ReadOnly entfernen)
                Try
                    ' Resetting the attributes clears read-only, so File.Copy can overwrite the
                    ' target file.
                    If File.Exists(Ziel & "\" & Datei.Name) = True Then
                        File.SetAttributes(Ziel & "\" & Datei.Name, FileAttributes.Normal)
                    End If
                Catch
                    Fehler = True
                    CopyError = True
                    FehlerArray2.Add("Keinen Zugriff auf Datei: " & Datei.FullName)
                End Try

                '---- neuer Code
                'hier wird überprüft, ob nur updates kopiert werden sollen und falls sie schon im ziel existieren deren
                'letztes änderungsdatum überprüft werden.
                Try
                    ' In update mode, an existing target is replaced only when the source was
                    ' written later. Stats still runs for skipped files, so they count toward
                    ' progress.
                    If CB_update_only.Checked = True Then
                        If File.Exists(Ziel & "\" & Datei.Name) = True Then
                            'Kopieren falls das letzte Änderungsdatum der Quelldatei neuer als das Letzte der Zieldatei ist.
                            If Datei.LastWriteTime > File.GetLastWriteTime(Ziel & "\" & Datei.Name) Then
                                File.Copy(Datei.FullName, Ziel & "\" & Datei.Name, True)
                            End If

                            'hier wird die sub aufgerufen, um die Progressbar zu aktualisieren
                            Stats()
                        Else
                            'kopieren, wenn die datei im ziel nicht existiert
                            File.Copy(Datei.FullName, Ziel & "\" & Datei.Name, Ueberschreiben)

                            ' ProgressBar aktualisieren aufrufen.
                            Stats()
                        End If
                    Else
                        ' kopieren, wenn die Datei im Ziel nicht existiert oder überschrieben werden soll
                        If Not File.Exists(Ziel & "\" & Datei.Name) Or Ueberschreiben Then
                            ' In normal mode, an existing target is left alone unless
                            ' Ueberschreiben is set, and then Stats is not called for it.
                            File.Copy(Datei.FullName, Ziel & "\" & Datei.Name, Ueberschreiben)
                            Stats()
                        End If
                    End If
                Catch ex As Exception
                    Fehler = True
                    CopyError = True
                    ' The error is logged under the current file name, and the loop moves on to
                    ' the next file.
                    FehlerArray2.Add(ex.Message & " - " & Dateiname)
                End Try
                '--- neuer Code ENDE

            Next
        Catch ex As Exception
            Fehler = True
            CopyError = True
            FehlerArray2.Add(ex.Message)
        End Try

        Application.DoEvents()

        'Alle Dirs (Rekursiv) im Ordner aufrufen und Funktion neu aufrufen
        Try
            ' Each subfolder is copied in full before the next one, so the target tree mirrors the
            ' source tree depth-first.
            For Each currentdir In sourcedir.GetDirectories
                OrdnerCopy(currentdir.FullName, Ziel & "\" & currentdir.Name, Ueberschreiben)
            Next
        Catch ex As Exception
            Fehler = True
            CopyError = True
            FehlerArray1.Add(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the file name alone as programname and the full path as programdir. A path that does
    ''' not exist is rejected and the box is cleared.
    ''' </summary>
    Public Sub ProgramEintragEinfügen()

        If TB_prog_name.Text = "" Then
            MsgBox("Bitte geben Sie einen Datensatz ein")
            Exit Sub
        ElseIf File.Exists(TB_prog_name.Text) = False Then
            MsgBox("Das angegebene Programm wurde nicht gefunden!")
            TB_prog_name.Text = ""
            Exit Sub
        End If

        'Get current program name
        Dim ProgInfo As New IO.FileInfo(TB_prog_name.Text)

        Try
            con.Open()
            DBcmd.CommandText = "insert into programs (programname, programdir) values ('" & _
                ProgInfo.Name.Replace("'", "##39##") & "', '" & TB_prog_name.Text.Replace("'", "##39##") & _
                "')"
            DBcmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        con.Close()

        TB_prog_name.Text = ""

        LoadTableFromDB("programs")

    End Sub

    Public Sub ProgramEintragLöschen()

        If LB_prog.SelectedIndex < 0 Then
            MsgBox("Bitte einen Datensatz auswählen")
            Exit Sub
        End If
        If MsgBox("Wollen Sie den ausgewählten Datensatz wirklich löschen?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        Try
            con.Open()

            ' Deletion matches the file name only, so every row with that programname is removed.
            DBcmd.CommandText = "delete from programs where programname = '" & _
                Programme_Name(LB_prog.SelectedIndex).Replace("'"c, "##39##") & "'"
            DBcmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        con.Close()

        TB_prog_name.Text = ""

        LoadTableFromDB("programs")

    End Sub

#End Region

#Region "  -------------------- Registry Funktionen -------------------- "

    ''' <summary>
    ''' Reads the AutoBackupTool value under the current user's Run key and sets Autostart and the
    ''' checkbox from it.
    ''' </summary>
    Public Sub RegKeyauslesen()

        Try
            AutoBackupRegKey = Registry.CurrentUser.OpenSubKey( _
                "SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
            RegKey = AutoBackupRegKey.GetValue("AutoBackupTool")
        Catch
            ' A failure while opening or reading counts as autostart being off.
            Autostart = False
            RegKey = Nothing
        End Try

        AutoBackupRegKey.Close()

        ' For a String, = Nothing is also true for "", so an empty value is treated as no
        ' autostart.
        If RegKey = Nothing Then
            Autostart = False
            CB_autostart.Checked = False
            Exit Sub
        End If

        'wenn key vorhanden, dann:
        If RegKey.ToLower.Contains("autobackup.exe") = True Then
            ' The value counts as autostart only if it contains autobackup.exe, compared in
            ' lowercase. Otherwise the checkbox keeps its current state.
            Autostart = True
            CB_autostart.Checked = True
        End If
    End Sub

#End Region

End Class
