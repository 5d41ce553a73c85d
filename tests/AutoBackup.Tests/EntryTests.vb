''' <summary>
''' Covers creating, validating, editing and deleting backup entries on tab 1 of the main form.
''' AddEntry fills the name, folder and interval fields and clicks BTN_check, and TestProgram
''' answers the confirmation with Yes. A refusal is recognised by its message-box text in
''' TestProgram.Messages and by the entry list staying unchanged.
''' </summary>
Public Class EntryTests

    <Fact>
    Public Sub CheckAddsANewEntryAndRefusesAnEmptyName()
        TestProgram.Reset()
        Dim quelle = TestProgram.Folder("Quelle")
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            TestProgram.AddEntry(main, "", quelle)
                            Assert.Contains(TestProgram.Messages, Function(m) m.Contains("Bitte geben Sie einen Namen an!"))
                            ' An empty name must leave the list empty.
                            Assert.Empty(main.CLB_Backup.Items)
                            TestProgram.AddEntry(main, "Peter's Fotos", quelle, "7")
                            Assert.Equal({"Peter's Fotos"}, main.CLB_Backup.Items.Cast(Of String))
                            ' After a successful add, the name field is expected to be cleared for
                            ' the next entry.
                            Assert.Equal("", main.TB_backup_name.Text)
                        End Sub)
    End Sub

    <Fact>
    Public Sub PickedSourceFolderFillsTheFolderAndTheName()
        TestProgram.Reset()
        ' Set before the click; TestProgram's timer writes this path into the open folder dialog
        ' and closes it with OK.
        TestProgram.FolderAnswer = TestProgram.Folder("Daten/Fotos")
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            main.TabControl.SelectedIndex = 1
                            main.BTN_search_backup_dir.PerformClick()
                            Assert.Equal(TestProgram.Typed(TestProgram.FolderAnswer), main.TB_backup_dir_name.Text)
                            ' The entry name is expected to come from the last segment of the
                            ' picked folder.
                            Assert.Equal("Fotos", main.TB_backup_name.Text)
                        End Sub)
    End Sub

    <Fact>
    Public Sub CheckRefusesInvalidEntries()
        TestProgram.Reset()
        Dim quelle = TestProgram.Folder("Daten/Fotos")
        Dim andere = TestProgram.Folder("Andere")
        ' Each row holds name, folder, interval and last-backup date, then the expected message.
        ' Intervals 0 and 121 are refused, while 1, 3, 5 and 7 pass in other tests. "FOTOS"
        ' clashes with "Fotos", so names must compare case-insensitively. The parent folder of
        ' Fotos's source counts as already used.
        Dim refused = {
            ({"Neu", "", "1", ""}, "Bitte geben Sie einen Quell-Ordner ein!"),
            ({"Neu", quelle & "-fehlt", "1", ""}, "Der eingegebene Quell-Ordner konnte nicht gefunden werden!"),
            ({"Neu", andere, "1", CStr(Date.Today.AddDays(1))}, "Das Datum des letzten Backups darf nicht in der Zukunft liegen!"),
            ({"Neu", andere, "0", ""}, "Bitte geben Sie einen gültigen Backup Intervall ein!"),
            ({"Neu", andere, "121", ""}, "Bitte geben Sie einen gültigen Backup Intervall ein!"),
            ({"FOTOS", andere, "1", ""}, "Der eingegebene Name wird bereits verwendet!"),
            ({"Neu", Path.GetDirectoryName(quelle), "1", ""}, "Das eingegebene Verzeichnis wird bereits verwendet!")}
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            TestProgram.AddEntry(main, "Fotos", quelle)
                            For Each entry In refused
                                ' Clearing the list makes each row's assert see only its own
                                ' message.
                                TestProgram.Messages.Clear()
                                main.TB_backup_name.Text = entry.Item1(0)
                                ' An empty folder stays empty, because the test needs it unchanged
                                ' for the missing-folder case.
                                main.TB_backup_dir_name.Text = If(entry.Item1(1) = "", "", TestProgram.Typed(entry.Item1(1)))
                                main.TB_backup_days.Text = entry.Item1(2)
                                main.TB_backup_last_backup.Text = entry.Item1(3)
                                main.BTN_check.PerformClick()
                                ' Gives the 100 ms answer timer time to record the message box.
                                TestProgram.Pump(100)
                                Assert.Contains(TestProgram.Messages, Function(m) m.Contains(entry.Item2))
                                Assert.Equal({"Fotos"}, main.CLB_Backup.Items.Cast(Of String))
                            Next
                        End Sub)
    End Sub

    <Fact>
    Public Sub ForbiddenCharacterInTheSourceFolderDisablesCheck()
        TestProgram.Reset()
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            main.TabControl.SelectedIndex = 1
                            ' The '|' is expected to disable BTN_check at once, while typing and
                            ' before any click.
                            main.TB_backup_dir_name.Text = "\tmp\Daten|Fotos"
                            Assert.True(TestProgram.PumpUntil(Function() Not main.BTN_check.Enabled))
                            Assert.Contains(TestProgram.Messages, Function(m) m.StartsWith("Ungültiges Zeichen"))
                            ' Removing the character is expected to enable the button again.
                            main.TB_backup_dir_name.Text = "\tmp\Daten"
                            Assert.True(TestProgram.PumpUntil(Function() main.BTN_check.Enabled))
                        End Sub)
    End Sub

    <Fact>
    Public Sub PickingAnEntryFillsTheFieldsAndAChangeIsSaved()
        TestProgram.Reset()
        Dim quelle = TestProgram.Folder("Quelle")
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            TestProgram.AddEntry(main, "Alt", quelle, "3")
                            main.CLB_Backup.SelectedIndex = 0
                            Assert.Equal("Alt", main.TB_backup_name.Text)
                            Assert.Equal(TestProgram.Typed(quelle), main.TB_backup_dir_name.Text)
                            ' A new entry shows this start date as its last backup, and today as
                            ' its next one, so it is due at once.
                            Assert.Equal(CStr(CDate("01.01.2010")), main.TB_backup_last_backup.Text)
                            Assert.Equal(CStr(Date.Today), main.TB_backup_next.Text)
                            main.TB_backup_name.Text = "Neu"
                            main.TB_backup_last_backup.Text = CStr(Date.Today)
                            Assert.True(TestProgram.PumpUntil(Function() main.BTN_check.BackColor = Color.OrangeRed))
                            main.BTN_check.PerformClick()
                            TestProgram.Pump(100)
                            ' Changing an existing entry asks whether to save it; the Yes answer
                            ' stores the new name and date.
                            Assert.Contains(TestProgram.Messages, Function(m) m.Contains("Möchten Sie jetzt die Änderung in der Datenbank abspeichern?"))
                            Assert.Equal({"Neu"}, main.CLB_Backup.Items.Cast(Of String))
                            main.CLB_Backup.SelectedIndex = 0
                            ' The next date is the last backup plus the interval: today plus 3
                            ' days.
                            Assert.Equal(CStr(Date.Today.AddDays(3)), main.TB_backup_next.Text)
                            ' An emptied last-backup date is saved as the old date, so the entry is due.
                            main.TB_backup_last_backup.Text = ""
                            Assert.True(TestProgram.PumpUntil(Function() main.BTN_check.BackColor = Color.OrangeRed))
                            main.BTN_check.PerformClick()
                            main.CLB_Backup.SelectedIndex = 0
                            Assert.Equal(CStr(CDate("01.01.2000")), main.TB_backup_last_backup.Text)
                            ' A date missing in the database shows the same way.
                            main.BTN_Clear.PerformClick()
                            TestProgram.Sql("update backups set lastbackup = null")
                            main.CLB_Backup.SelectedIndex = 0
                            Assert.Equal({"01.01.2000", "3", CStr(Date.Today)}, {main.TB_backup_last_backup.Text, main.TB_backup_days.Text, main.TB_backup_next.Text})
                        End Sub)
    End Sub

    <Fact>
    Public Sub DeleteRemovesThePickedEntryAndClearEmptiesTheFields()
        TestProgram.Reset()
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            TestProgram.AddEntry(main, "Peter's Fotos", TestProgram.Folder("Eins"))
                            TestProgram.AddEntry(main, "Musik", TestProgram.Folder("Zwei"))
                            main.CLB_Backup.SelectedIndex = 0
                            ' The delete confirmation is answered Yes, and the pump lets that
                            ' happen before the list is checked.
                            main.BTN_backup_del.PerformClick()
                            TestProgram.Pump(100)
                            Assert.Equal({"Musik"}, main.CLB_Backup.Items.Cast(Of String))
                            main.CLB_Backup.SelectedIndex = 0
                            Assert.Equal("Musik", main.TB_backup_name.Text)
                            main.BTN_Clear.PerformClick()
                            Assert.Equal("", main.TB_backup_name.Text & main.TB_backup_dir_name.Text & main.TB_backup_days.Text)
                            ' Clear is expected to empty the fields and deselect the list (-1).
                            Assert.Equal(-1, main.CLB_Backup.SelectedIndex)
                        End Sub)
    End Sub

End Class
