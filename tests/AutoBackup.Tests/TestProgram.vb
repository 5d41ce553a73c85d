' Test helper: starts the program's main form on a UI thread of its own, as the program's start
' does, and answers its message boxes (Yes to a question), keeping their texts.
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class TestProgram
    Public Shared ReadOnly Messages As New List(Of String)
    Public Shared ReadOnly Dir As String = Path.GetDirectoryName(GetType(Global.AutoBackup.AutoBackup).Assembly.Location)

    ''' <summary>Runs a test's steps on a new UI thread and hands on what it throws.</summary>
    Public Shared Sub Run(ByVal steps As Action)
        Dim failure As Exception = Nothing
        Dim ui As New Thread(Sub()
                                 Dim answer As New Windows.Forms.Timer With {.Interval = 100}
                                 AddHandler answer.Tick, AddressOf AnswerBoxes
                                 answer.Start()
                                 Try
                                     steps()
                                 Catch ex As Exception
                                     failure = ex
                                 Finally
                                     answer.Stop()
                                     For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         open.Dispose()
                                     Next
                                 End Try
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>The folder that the next folder dialog answers with, as the dialog gives it here.</summary>
    Public Shared FolderAnswer As String

    Private Shared Sub AnswerBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
            Dim fields As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
            If TypeOf box.GetType().GetField("owner", fields)?.GetValue(box) Is FolderBrowserDialog Then
                Dim dialog = box.GetType().GetField("owner", fields).GetValue(box)
                GetType(FolderBrowserDialog).GetField("selectedPath", fields).SetValue(dialog, FolderAnswer)
                box.DialogResult = DialogResult.OK
            End If
            If box.GetType().Name <> "MessageBoxForm" Then Continue For
            Messages.Add(box.Text & ": " & CStr(box.GetType().GetField("msgbox_text", fields).GetValue(box)))
            Dim buttons = CType(box.GetType().GetField("msgbox_buttons", fields).GetValue(box), MessageBoxButtons)
            box.DialogResult = If(buttons = MessageBoxButtons.YesNo, DialogResult.Yes, DialogResult.OK)
        Next
    End Sub

    ''' <summary>
    ''' Starts the main form as the program does: its default instance, with the program as the
    ''' application's assembly, and the Run key that the start makes.
    ''' </summary>
    Public Shared Function Start() As Global.AutoBackup.AutoBackup
        Dim app As Object = Global.AutoBackup.My.MyProject.Application
        GetType(ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", BindingFlags.Instance Or BindingFlags.NonPublic).
            SetValue(app, New ApplicationServices.AssemblyInfo(GetType(Global.AutoBackup.AutoBackup).Assembly))
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run").Close()
        Dim main As Global.AutoBackup.AutoBackup = Global.AutoBackup.My.MyProject.Forms.AutoBackup
        main.Show()
        Pump(300)
        Return main
    End Function

    ''' <summary>Pumps until the condition holds, at most a few timer ticks long; tells whether it came.</summary>
    Public Shared Function PumpUntil(ByVal condition As Func(Of Boolean), Optional ByVal milliseconds As Integer = 3000) As Boolean
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        Do Until condition() OrElse Date.Now > until
            Pump(20)
        Loop
        Return condition()
    End Function

    Public Shared Sub Pump(ByVal milliseconds As Integer)
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        Do While Date.Now < until
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>A folder made for a test, with the files named, each holding its own name.</summary>
    Public Shared Function Folder(ByVal name As String, ParamArray files As String()) As String
        Dim full As String = Path.Combine(Path.GetTempPath(), "autobackup-tests", name)
        Directory.CreateDirectory(full)
        For Each file As String In files
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(full, file)))
            IO.File.WriteAllText(Path.Combine(full, file), file)
        Next
        Return full
    End Function

    ''' <summary>A path as the program's users type it: backslashes, no drive letter.</summary>
    Public Shared Function Typed(ByVal full As String) As String
        Return full.Replace("/"c, "\"c)
    End Function

    ''' <summary>Adds a backup entry through tab 1 and BTN_check, answering Yes.</summary>
    Public Shared Sub AddEntry(ByVal main As Global.AutoBackup.AutoBackup, ByVal name As String, ByVal folder As String, Optional ByVal days As String = "1")
        main.TabControl.SelectedIndex = 1
        main.TB_backup_name.Text = name
        main.TB_backup_dir_name.Text = Typed(folder)
        main.TB_backup_days.Text = days
        main.BTN_check.PerformClick()
        Pump(200)
    End Sub

    ''' <summary>Saves the settings through tab 2 with the first target, after the changes given.</summary>
    Public Shared Sub SaveSettings(ByVal main As Global.AutoBackup.AutoBackup, ByVal target As String, Optional ByVal changes As Action = Nothing)
        main.TabControl.SelectedIndex = 2
        main.TB_set_backup_dir1.Text = Typed(target)
        If changes IsNot Nothing Then changes()
        main.BTN_save_settings.PerformClick()
        Pump(200)
    End Sub

    ''' <summary>Changes the program's database from outside, as another program would.</summary>
    Public Shared Sub Sql(ByVal statement As String)
        Using db As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(Dir, "AutoBackupDB.mdb")), command = db.CreateCommand()
            db.Open()
            command.CommandText = statement
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Removes what an earlier test left beside the program: database, logs and update files.</summary>
    Public Shared Sub Reset()
        For Each name As String In {"AutoBackupDB.mdb", "Log.txt", "Update.done", "update.bat", "AutoBackup-update.exe", "version.txt"}
            File.Delete(Path.Combine(Dir, name))
        Next
        If Directory.Exists(Path.Combine(Path.GetTempPath(), "autobackup-tests")) Then Directory.Delete(Path.Combine(Path.GetTempPath(), "autobackup-tests"), True)
        Messages.Clear()
    End Sub
End Class
