' Shows a copy-progress window at the bottom-right of the primary screen and hides the AutoBackup
' form while it is open. The public KopierenAbbrechen flag is set by the cancel button and read
' when the form closes to decide whether AutoBackup is shown again. The error list can be written
' to a log file, which is then opened.
Imports System.IO
Public Class CopyBox
    Public KopierenAbbrechen As Boolean

    Private Sub CopyBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = My.Application.Info.ProductName
        ' Subtracting the form's width and height from the working area places it in the
        ' bottom-right corner, clear of the taskbar.
        MyClass.Left = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - MyClass.Width
        MyClass.Top = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - MyClass.Height
        TopMost = True
        BTNClose.Enabled = False
        BTNClose.Visible = False
        KopierenAbbrechen = False
        PBAnzahl.Value = 0
        AutoBackup.Hide()
    End Sub

    Private Sub CopyBox_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' AutoBackup comes back when Automode is False, Fehler is True, or copying was cancelled;
        ' otherwise it stays hidden.
        If AutoBackup.Automode = False Or AutoBackup.Fehler = True Or KopierenAbbrechen = True Then AutoBackup.Show()
    End Sub

    Private Sub BTNAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNAbbrechen.Click
        ' This only sets the flag; it neither stops copying nor closes the form.
        KopierenAbbrechen = True
    End Sub

    Private Sub BTNClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNClose.Click
        ' Close first runs FormClosing, which may show AutoBackup just before it is closed here.
        Close()
        AutoBackup.Close()
    End Sub

    Private Sub BTNLogDatei_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNLogDatei.Click
        Try
            ' Removing the old log lets the appending writes below start from an empty file.
            If File.Exists(AutoBackup.Datenbankpath & "Log.txt") = True Then
                File.Delete(AutoBackup.Datenbankpath & "Log.txt")
            End If
            Dim Fehlerobj As Object
            For Each Fehlerobj In LBFehler.Items
                ' Each error-list item is appended as its own line.
                My.Computer.FileSystem.WriteAllText(AutoBackup.Datenbankpath & "Log.txt", Fehlerobj & vbNewLine, True)
            Next

            My.Computer.FileSystem.WriteAllText(AutoBackup.Datenbankpath & "Log.txt", "AutoBackup-Version: " & My.Application.Info.Version.ToString & vbNewLine, True)
            My.Computer.FileSystem.WriteAllText(AutoBackup.Datenbankpath & "Log.txt", "AutoBackup-Verzeichnis: " & My.Application.Info.DirectoryPath & vbNewLine, True)
            System.Diagnostics.Process.Start(AutoBackup.Datenbankpath & "Log.txt")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub CBfehlerLog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBfehlerLog.CheckedChanged
        If CBfehlerLog.Checked = True Then
            ' Checking the box expands the form and unchecking it collapses the form; both
            ' recentre it on screen.
            MyClass.Height = 1000
            CenterToScreen()
        Else
            MyClass.Height = 0
            CenterToScreen()
        End If
    End Sub
End Class
