''' <summary>
''' Covers tab 2: saving settings, reloading them after a restart, refusing bad values, the
''' unsaved-change signal and the list of programs to start. SaveSettings sets the first target,
''' applies the given changes and clicks save. Refusals are checked against the collected
''' message-box texts.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub SavedSettingsAreLoadedAfterARestart()
        TestProgram.Reset()
        Dim ziel1 = TestProgram.Folder("Ziel1")
        Dim ziel2 = TestProgram.Folder("Ziel2")
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            TestProgram.SaveSettings(main, ziel1, Sub()
                                                                      main.CB_add_backup.Checked = True
                                                                      main.TB_set_backup_dir2.Text = TestProgram.Typed(ziel2)
                                                                      main.CB_new_subdir2.Checked = True
                                                                      main.CB_update_only.Checked = False
                                                                      main.TB_sec.Text = "5"
                                                                  End Sub)
                            ' Save is expected to confirm with a message box, which TestProgram
                            ' answers and records.
                            Assert.Contains(TestProgram.Messages, Function(m) m.Contains("Einstellungen wurden erfolgreich gespeichert"))
                            main.Close()
                        End Sub)
        TestProgram.Run(Sub()
                            ' A new Run starts the form again, so these values can only come from
                            ' what was saved.
                            Dim main = TestProgram.Start()
                            main.TabControl.SelectedIndex = 2
                            Assert.Equal(TestProgram.Typed(ziel1), main.TB_set_backup_dir1.Text)
                            Assert.Equal(TestProgram.Typed(ziel2), main.TB_set_backup_dir2.Text)
                            ' The second target field is expected to be enabled because the
                            ' additional-backup option was saved as checked.
                            Assert.True(main.CB_add_backup.Checked AndAlso main.CB_new_subdir2.Checked AndAlso main.TB_set_backup_dir2.Enabled)
                            Assert.False(main.CB_update_only.Checked)
                            Assert.Equal("5", main.TB_sec.Text)
                        End Sub)
    End Sub

    <Fact>
    Public Sub SaveRefusesInvalidSettings()
        TestProgram.Reset()
        Dim ziel = TestProgram.Folder("Ziel")
        ' Each key is the expected first line of the error, and each value breaks one setting. The
        ' empty target works because the changes run after SaveSettings has set the target.
        ' Checking the additional backup leaves its folder empty, and a delay of 61 is refused.
        Dim refused As New Dictionary(Of String, Action(Of Global.AutoBackup.AutoBackup)) From {
            {"Das Backup-Zielverzeichnis ist ungültig!", Sub(main) main.TB_set_backup_dir1.Text = ""},
            {"Das Zusatz-Backup-Zielverzeichnis ist ungültig!", Sub(main) main.CB_add_backup.Checked = True},
            {"Die Startverzögerung ist ungültig!", Sub(main) main.TB_sec.Text = "61"}}
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            For Each change In refused
                                TestProgram.Messages.Clear()
                                TestProgram.SaveSettings(main, ziel, Sub() change.Value.Invoke(main))
                                ' Exactly one box is expected; a record is "title: text", so its
                                ' part before the first CR must be "Fehler: " plus the key.
                                Assert.Equal({"Fehler: " & change.Key}, TestProgram.Messages.Select(Function(m) m.Split(ControlChars.Cr)(0)))
                                ' Undoes the option changes, so the next row fails only on its own
                                ' change.
                                main.CB_add_backup.Checked = False
                                main.TB_sec.Text = "10"
                            Next
                        End Sub)
    End Sub

    <Fact>
    Public Sub UnsavedChangesBlinkAndForbiddenCharactersDisableSaving()
        TestProgram.Reset()
        Dim ziel = TestProgram.Folder("Ziel")
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            TestProgram.SaveSettings(main, ziel)
                            ' Right after a save, the button is expected not to turn OrangeRed
                            ' within 2.5 seconds.
                            Assert.False(TestProgram.PumpUntil(Function() main.BTN_save_settings.BackColor = Color.OrangeRed, 2500))
                            main.TB_sec.Text = "20"
                            Assert.True(TestProgram.PumpUntil(Function() main.BTN_save_settings.BackColor = Color.OrangeRed))
                            ' The '?' in the target is expected to disable saving and to show a
                            ' message starting with the forbidden-character text.
                            main.TB_set_backup_dir1.Text = "\tmp\Ziel?"
                            Assert.True(TestProgram.PumpUntil(Function() Not main.BTN_save_settings.Enabled))
                            Assert.Contains(TestProgram.Messages, Function(m) m.StartsWith("Ungültiges Zeichen"))
                        End Sub)
    End Sub

    <Fact>
    Public Sub ProgramsAreAddedPickedAndDeleted()
        TestProgram.Reset()
        ' Folder creates start.sh holding its own name; programm is the full path to it.
        Dim programm = Path.Combine(TestProgram.Folder("Programme", "start.sh"), "start.sh")
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            main.TabControl.SelectedIndex = 2
                            main.CB_start_prog.Checked = True
                            main.TB_prog_name.Text = programm & "-fehlt"
                            main.BTN_prog_add.PerformClick()
                            Assert.Contains(TestProgram.Messages, Function(m) m.Contains("Das angegebene Programm wurde nicht gefunden!"))
                            main.TB_prog_name.Text = programm
                            main.BTN_prog_add.PerformClick()
                            ' The list is expected to show only the file name and to clear the
                            ' input field.
                            Assert.Equal({"start.sh"}, main.LB_prog.Items.Cast(Of String))
                            Assert.Equal("", main.TB_prog_name.Text)
                            main.LB_prog.SelectedIndex = 0
                            ' Picking the entry is expected to bring back the full path, not just
                            ' the shown name.
                            Assert.Equal(programm, main.TB_prog_name.Text)
                            main.BTN_prog_del.PerformClick()
                            Assert.Empty(main.LB_prog.Items)
                        End Sub)
    End Sub

End Class
