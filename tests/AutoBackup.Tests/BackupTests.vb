''' <summary>
''' Drives whole backup runs through the main form and checks what ends up in the target folders.
''' Each test first calls TestProgram.Reset, then builds source and target folders under the temp
''' directory and runs its steps on a UI thread through TestProgram.Run. Tests that span several Run
''' calls start the form afresh each time, so only the database beside the program and the folders
''' carry over between calls. Message boxes are answered Yes or OK by TestProgram's timer, and their
''' texts are collected in TestProgram.Messages for the asserts.
''' </summary>
Public Class BackupTests
    ''' <summary>
    ''' Today's date as yyyy-MM-dd, the folder name the tests expect for the dated subfolder when
    ''' the new-subdirectory option is on.
    ''' </summary>
    Private Shared ReadOnly Heute As String = Date.Today.ToString("yyyy-MM-dd")

    ''' <summary>
    ''' My.Forms is read on each call instead of cached, so a CopyBox that has been disposed is
    ''' replaced by a fresh default instance the next time.
    ''' </summary>
    Private Shared Function CopyBox() As Global.AutoBackup.CopyBox
        Return Global.AutoBackup.My.MyProject.Forms.CopyBox
    End Function

    ''' <summary>Starts the program with the target saved and the entries Eins (A\a.txt) and Zwei (B\b.txt).</summary>
    Private Shared Function StartWithTwoEntries(ByVal ziel As String) As Global.AutoBackup.AutoBackup
        ' The settings are saved before any entry is added, so a backup target exists; AddEntry
        ' uses its default interval of "1".
        Dim main = TestProgram.Start()
        TestProgram.SaveSettings(main, ziel)
        TestProgram.AddEntry(main, "Eins", TestProgram.Folder("A", "a.txt"))
        TestProgram.AddEntry(main, "Zwei", TestProgram.Folder("B", "b.txt"))
        Return main
    End Function

    <Fact>
    Public Sub OnlyTheCheckedSecondEntryIsCopiedFromItsOwnFolderAlsoWithoutALastBackupDate()
        TestProgram.Reset()
        Dim ziel = TestProgram.Folder("Ziel")
        ' Closing ends the first run, so both entries are stored before the database is edited
        ' from outside.
        TestProgram.Run(Sub() StartWithTwoEntries(ziel).Close())
        ' The database file is changed directly while no form is open; the second start must then
        ' read a null last-backup date for Zwei.
        TestProgram.Sql("update backups set lastbackup = null where backupname = 'Zwei'")
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            main.TabControl.SelectedIndex = 1
                            ' Index 1 is Zwei, because entries are listed in the order they were
                            ' added; Eins stays unchecked.
                            main.CLB_Backup.SetItemChecked(1, True)
                            main.BTN_backup.PerformClick()
                        End Sub)
        ' Only the file names are compared, so this proves which source folder fed which target
        ' subfolder: B's b.txt goes under Zwei.
        Assert.Equal({"b.txt"}, Directory.GetFiles(Path.Combine(ziel, "Zwei")).Select(AddressOf Path.GetFileName))
        Assert.False(Directory.Exists(Path.Combine(ziel, "Eins")))
    End Sub

    <Fact>
    Public Sub RunCopiesDueEntriesToBothTargetsLogsMissingFoldersAndStartsThePrograms()
        TestProgram.Reset()
        Dim ziel1 = TestProgram.Folder("Ziel1")
        Dim ziel2 = TestProgram.Folder("Ziel2")
        Dim fehlt = TestProgram.Folder("Fehlt")
        Dim marke = Path.Combine(TestProgram.Folder("Programme"), "gestartet")
        Dim programm = Path.Combine(TestProgram.Folder("Programme"), "start.sh")
        ' The script touches the marker file when it runs, so the final File.Exists check proves
        ' that the program launched it.
        File.WriteAllText(programm, "#!/bin/sh" & vbLf & "touch " & marke & vbLf)
        Process.Start("chmod", "+x " & programm).WaitForExit()
        ' This pre-creates the file the backup would write into Ziel1\<today>\Peter's; the outer
        ' Combine then points at that file.
        Dim neuer = Path.Combine(TestProgram.Folder(Path.Combine("Ziel1", Heute, "Peter's"), "d.txt"), "d.txt")
        File.WriteAllText(neuer, "neuer")
        ' The content "neuer" and a write time one day ahead make this target newer than the
        ' source d.txt, and the final assert expects it to stay untouched.
        File.SetLastWriteTime(neuer, Date.Now.AddDays(1))
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            TestProgram.SaveSettings(main, ziel1, Sub()
                                                                      main.CB_new_subdir.Checked = True
                                                                      main.CB_add_backup.Checked = True
                                                                      main.TB_set_backup_dir2.Text = TestProgram.Typed(ziel2)
                                                                      main.CB_start_prog.Checked = True
                                                                      main.TB_prog_name.Text = programm
                                                                      main.BTN_prog_add.PerformClick()
                                                                  End Sub)
                            ' The apostrophe in the name and the nested sub/s.txt exercise quoting
                            ' and recursive copying.
                            TestProgram.AddEntry(main, "Peter's", TestProgram.Folder("Quelle", "d.txt", "sub/s.txt"))
                            ' The folder exists when the entry is checked and is deleted just
                            ' before the backup, so the run logs it as missing.
                            TestProgram.AddEntry(main, "Fehlt", fehlt)
                            ' Später gets a five-day interval; its last-backup date is set to
                            ' yesterday below, so it is not due.
                            TestProgram.AddEntry(main, "Später", TestProgram.Folder("Später", "n.txt"), "5")
                            main.CLB_Backup.SelectedIndex = 2
                            main.TB_backup_last_backup.Text = CStr(Date.Today.AddDays(-1))
                            ' BTN_check turning OrangeRed marks an unsaved change; the click then
                            ' stores the date, with the question answered Yes.
                            Assert.True(TestProgram.PumpUntil(Function() main.BTN_check.BackColor = Color.OrangeRed))
                            main.BTN_check.PerformClick()
                            Directory.Delete(fehlt)
                            main.BTN_backup.PerformClick()
                            Assert.Contains(TestProgram.Messages, Function(m) m.Contains("Leider konnten nicht alle Daten gesichert werden"))
                            ' The error line quotes the folder in its typed, backslash form.
                            Assert.Contains("-DIR- " & TestProgram.Typed(fehlt) & " wurde nicht gefunden!", CopyBox.LBFehler.Items.Cast(Of String))
                            main.CLB_Backup.SelectedIndex = 0
                            Assert.Equal(CStr(Date.Today), main.TB_backup_last_backup.Text)
                            main.CLB_Backup.SelectedIndex = 1
                            ' Fehlt keeps the date a new entry starts with. CDate("01.01.2010")
                            ' reads the same in day-first and month-first cultures.
                            Assert.Equal(CStr(CDate("01.01.2010")), main.TB_backup_last_backup.Text)
                            main.CLB_Backup.SelectedIndex = 2
                            ' Später keeps yesterday, so an entry that is not due is skipped and
                            ' its date is left alone.
                            Assert.Equal(CStr(Date.Today.AddDays(-1)), main.TB_backup_last_backup.Text)
                            CopyBox.CBfehlerLog.Checked = True
                            ' Ticking the error-log box is expected to enlarge the CopyBox beyond
                            ' 228 pixels.
                            Assert.True(CopyBox.Height > 228)
                            CopyBox.BTNLogDatei.PerformClick()
                            Dim log = File.ReadAllText(Path.Combine(TestProgram.Dir, "Log.txt"))
                            Assert.Contains("wurde nicht gefunden!", log)
                            ' The version line comes from the assembly that TestProgram.Start
                            ' installs as the application's assembly.
                            Assert.Contains("AutoBackup-Version: 1.0.0.0", log)
                            CopyBox.BTNClose.PerformClick()
                            ' Closing the CopyBox after the run is expected to close the main form
                            ' as well.
                            Assert.True(main.IsDisposed)
                        End Sub)
        Assert.Equal("neuer", File.ReadAllText(neuer))
        Assert.True(File.Exists(Path.Combine(ziel1, Heute, "Peter's", "sub", "s.txt")))
        ' The second target gets no dated subfolder, and the copied file holds "d.txt" because
        ' Folder writes each file's own name as its content.
        Assert.Equal("d.txt", File.ReadAllText(Path.Combine(ziel2, "Peter's", "d.txt")))
        Assert.False(Directory.Exists(Path.Combine(ziel1, Heute, "Später")))
        Assert.True(File.Exists(marke))
    End Sub

    <Fact>
    Public Sub CountdownBacksUpAllAndClosesUnlessBackupStopsIt()
        TestProgram.Reset()
        Dim ziel = TestProgram.Folder("Ziel")
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            ' A start delay of one second starts the countdown sooner on the next
                            ' launches.
                            TestProgram.SaveSettings(main, ziel, Sub() main.TB_sec.Text = "1")
                            TestProgram.AddEntry(main, "Eins", TestProgram.Folder("A", "a.txt"))
                            main.Close()
                        End Sub)
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            ' Clicking Backup during the countdown is expected to stop it: after
                            ' 3.5 seconds the button still reads "Backup" and nothing has been
                            ' copied.
                            main.BTN_backup.PerformClick()
                            TestProgram.Pump(3500)
                            Assert.Equal("Backup", main.BTN_backup.Text)
                            Assert.False(Directory.Exists(Path.Combine(ziel, "Eins")))
                        End Sub)
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            ' With no click, the countdown is expected to back up every entry and
                            ' then close the form, within 10 seconds.
                            Assert.True(TestProgram.PumpUntil(Function() main.IsDisposed, 10000))
                        End Sub)
        Assert.True(File.Exists(Path.Combine(ziel, "Eins", "a.txt")))
    End Sub

    <Fact>
    Public Sub TrayMenuCancelsCopyingAndShowsAndHidesTheWindows()
        TestProgram.Reset()
        Dim ziel = TestProgram.Folder("Ziel")
        TestProgram.Run(Sub()
                            Dim main = StartWithTwoEntries(ziel)
                            AddHandler CopyBox.LBLDateienkopiert.TextChanged,
                                Sub(label, e) If CType(label, Label).Text = "1 Dateien kopiert" Then main.AutoBackupKopierenAbbrechenToolStripMenuItem.PerformClick()
                            main.BTN_backup.PerformClick()
                            Assert.Contains(TestProgram.Messages, Function(m) m.Contains("Kopieren wurde abgebrochen!"))
                            Assert.False(Directory.Exists(Path.Combine(ziel, "Zwei")))
                            main.InfoBoxAusblendenToolStripMenuItem.PerformClick()
                            ' Hiding the info box is expected to hide the CopyBox and also untick
                            ' the show-info-box option.
                            Assert.False(CopyBox.Visible OrElse main.CB_infobox_show.Checked)
                            main.InfoBoxAnzeigenToolStripMenuItem.PerformClick()
                            Assert.True(CopyBox.Visible)
                            main.FensterAusblendenToolStripMenuItem.PerformClick()
                            Assert.False(main.Visible)
                            main.FensterAnzeigenToolStripMenuItem.PerformClick()
                            Assert.True(main.Visible)
                            main.BeendenToolStripMenuItem.PerformClick()
                            Assert.True(main.IsDisposed)
                        End Sub)
        ' The file copied before the cancel is kept.
        Assert.True(File.Exists(Path.Combine(ziel, "Eins", "a.txt")))
    End Sub

End Class
