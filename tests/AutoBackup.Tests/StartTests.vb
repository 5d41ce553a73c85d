Imports Microsoft.Win32

''' <summary>
''' Checks what happens at start: creating or recovering the database, hiding the window, the close
''' and info buttons, and the autostart value in the registry. Each test resets the files beside the
''' program and starts the main form through TestProgram. The database test runs three starts one
''' after another, so each start sees the file the previous one left behind.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub FirstStartCreatesTheDatabaseAndTheNextStartListsItsEntries()
        TestProgram.Reset()
        Dim quelle = TestProgram.Folder("Quelle")
        ' A broken database that can't be removed (here: made immutable) is reported, and the
        ' program runs on without it.
        Dim broken = Path.Combine(TestProgram.Dir, "AutoBackupDB.mdb")
        ' A non-database file is placed where the database belongs; chattr +i then keeps the
        ' program from deleting it.
        File.WriteAllText(broken, "kaputt")
        Process.Start("chattr", "+i " & broken).WaitForExit()
        Try
            TestProgram.Run(Sub()
                                Dim main = TestProgram.Start()
                                Assert.Contains(TestProgram.Messages, Function(m) m.Contains("Die beschädigte Datenbank konnte nicht entfernt werden!"))
                                ' With the database unusable, the tabs are expected to stay
                                ' disabled.
                                Assert.False(main.TabControl.Enabled)
                                main.Close()
                            End Sub)
        Finally
            ' The flag is removed in Finally, so Reset and the next start can delete the file even
            ' if an assert failed.
            Process.Start("chattr", "-i " & broken).WaitForExit()
        End Try
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            ' The second start is expected to offer to recreate the database;
                            ' TestProgram answers Yes, which enables the tabs.
                            Assert.Contains(TestProgram.Messages, Function(m) m.Contains("Soll die Datenbank jetzt neu erstellt werden"))
                            Assert.True(main.TabControl.Enabled)
                            TestProgram.AddEntry(main, "Fotos", quelle)
                            main.Close()
                        End Sub)
        ' Cleared so that the third start can be shown to raise no message box at all.
        TestProgram.Messages.Clear()
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            Assert.Equal({"Fotos"}, main.CLB_Backup.Items.Cast(Of String))
                            Assert.True(main.TabControl.Enabled)
                            Assert.True(main.Visible)
                            Assert.Empty(TestProgram.Messages)
                        End Sub)
    End Sub

    <Fact>
    Public Sub NoGuiHidesTheWindowOnceShown()
        TestProgram.Reset()
        Dim ziel = TestProgram.Folder("Ziel")
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            TestProgram.SaveSettings(main, ziel, Sub() main.CB_no_gui.Checked = True)
                            main.Close()
                        End Sub)
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            Assert.True(main.CB_no_gui.Checked)
                            ' With no-GUI saved, the next start is expected to hide the window it
                            ' has just shown.
                            Assert.False(main.Visible)
                        End Sub)
    End Sub

    <Fact>
    Public Sub CloseButtonClosesTheMainWindow()
        TestProgram.Reset()
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            main.BTN_close.PerformClick()
                            TestProgram.Pump(100)
                            Assert.True(main.IsDisposed)
                        End Sub)
    End Sub

    <Fact>
    Public Sub InfoOpensTheAboutBoxAndTabZeroShowsTheHelp()
        TestProgram.Reset()
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            Assert.Equal(Global.AutoBackup.My.Resources.InfoText, main.TB_info.Text)
                            main.BTN_info.PerformClick()
                            TestProgram.Pump(200)
                            ' Single also asserts that exactly one AboutBox is open.
                            Dim about = Application.OpenForms.OfType(Of Global.AutoBackup.AboutBox).Single()
                            Assert.True(about.Visible)
                            Assert.Equal(Global.AutoBackup.My.Resources.AboutBoxText, about.LBLText.Text)
                            about.BTNOK.PerformClick()
                            TestProgram.Pump(100)
                            Assert.True(about.IsDisposed)
                        End Sub)
    End Sub

    <Fact>
    Public Sub AutostartSetsAndRemovesTheRunValue()
        TestProgram.Reset()
        ' Start creates this key under the current user beforehand, so OpenSubKey finds it.
        Dim run = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            main.TabControl.SelectedIndex = 2
                            main.CB_autostart.Checked = True
                            Dim value = Registry.CurrentUser.OpenSubKey(run).GetValue("AutoBackupTool")
                            ' The value is expected to be Datenbankpath followed directly by the
                            ' exe name.
                            Assert.Equal(main.Datenbankpath & "AutoBackup.exe", value)
                            Assert.Contains(TestProgram.Messages, Function(m) m.Contains("Autostart wurde erfolgreich eingerichtet"))
                            main.CB_autostart.Checked = False
                            ' Unticking is expected to delete the value, so GetValue returns
                            ' Nothing.
                            Assert.Null(Registry.CurrentUser.OpenSubKey(run).GetValue("AutoBackupTool"))
                            Assert.Contains(TestProgram.Messages, Function(m) m.Contains("Autostart wurde erfolgreich entfernt"))
                        End Sub)
    End Sub

End Class
