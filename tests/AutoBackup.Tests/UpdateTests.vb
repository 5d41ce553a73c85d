Imports System.Net
Imports System.Net.Sockets

Public Class UpdateTests

    ''' <summary>
    ''' Test helper: the update server, on this machine, reached through the web proxy setting that
    ''' points update.example here. It serves version.txt and the built AutoBackup.exe.
    ''' </summary>
    Private Class UpdateServer
        Implements IDisposable
        ''' <summary>
        ''' Port 0 lets the system pick a free loopback port, which is read back from LocalEndpoint
        ''' once Start has bound it.
        ''' </summary>
        Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 0)
        Private ReadOnly Version As String
        ''' <summary>
        ''' Counts the requests served, so the second test can check how often the program contacted
        ''' the update server.
        ''' </summary>
        Public Requests As Integer

        Public Sub New(ByVal version As String)
            Me.Version = version
            Listener.Start()
            ' Requests made through WebRequest's default proxy now reach this listener, whatever
            ' host they name. The listener must already be started for its port to be known.
            WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", CType(Listener.LocalEndpoint, IPEndPoint).Port)
            ' A background thread, so an AcceptTcpClient call that never returns does not keep the
            ' test process alive.
            Call New Threading.Thread(AddressOf Serve) With {.IsBackground = True}.Start()
        End Sub

        Private Sub Serve()
            ' Dispose stops the listener, which makes AcceptTcpClient throw a SocketException;
            ' catching it ends the loop and the thread quietly.
            Try
                Do
                    ' One request per connection: each client is answered and closed before the
                    ' next one is accepted.
                    Using client = Listener.AcceptTcpClient(), stream = client.GetStream()
                        Dim request = New StreamReader(stream)
                        Dim line = request.ReadLine()
                        ' Skips the remaining header lines up to the blank line that ends them,
                        ' since only the request line decides the reply.
                        Do Until request.ReadLine() = ""
                        Loop
                        Requests += 1
                        ' A request line that names version.txt gets the version string. Every
                        ' other request, such as the download, gets the built executable.
                        Dim body = If(line.Contains("/autobackup/version.txt"), Text.Encoding.ASCII.GetBytes(Version),
                                      File.ReadAllBytes(Path.Combine(TestProgram.Dir, "AutoBackup.exe")))
                        ' HTTP/1.0 with a Content-Length lets the client read exactly the body
                        ' before the connection closes.
                        Dim head = Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Length: " & body.Length & vbCrLf & vbCrLf)
                        stream.Write(head, 0, head.Length)
                        stream.Write(body, 0, body.Length)
                    End Using
                Loop
            Catch ex As SocketException
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Listener.Stop()
        End Sub
    End Class

    <Fact>
    Public Sub NewerVersionIsDownloadedWithUpdateBat()
        TestProgram.Reset()
        ' V.1.1 is the served version, so clicking the update button must report that the program
        ' is outdated.
        Using server As New UpdateServer("V.1.1")
            TestProgram.Run(Sub()
                                Dim main = TestProgram.Start()
                                main.BTN_update.PerformClick()
                                Assert.Contains(TestProgram.Messages, Function(m) m.Contains("ist veraltet!"))
                            End Sub)
        End Using
        ' Equal lengths show that the whole executable was saved as AutoBackup-update.exe, and
        ' update.bat must name both files in that order.
        Assert.Equal(New FileInfo(Path.Combine(TestProgram.Dir, "AutoBackup.exe")).Length, New FileInfo(Path.Combine(TestProgram.Dir, "AutoBackup-update.exe")).Length)
        Assert.Contains("AutoBackup-update.exe AutoBackup.exe", File.ReadAllText(Path.Combine(TestProgram.Dir, "update.bat")))
    End Sub

    <Fact>
    Public Sub SameVersionSavesTheCheckAnUnreachableServerIsReportedAndUpdateDoneIsAnnounced()
        TestProgram.Reset()
        Dim ziel = TestProgram.Folder("Ziel")
        ' The server is not in a Using block because it has to outlive the first run and is
        ' disposed partway through the second.
        Dim server As New UpdateServer("V.1.0")
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            TestProgram.SaveSettings(main, ziel)
                            main.BTN_update.PerformClick()
                            Assert.Contains(TestProgram.Messages, Function(m) m.Contains("Es ist kein Update für das AutoBackup-Tool verfügbar!"))
                            main.Close()
                        End Sub)
        ' Cleared so that Assert.Single in the next run counts only that run's messages.
        TestProgram.Messages.Clear()
        TestProgram.Run(Sub()
                            Dim main = TestProgram.Start()
                            ' Still one request after restarting, so this start did not query the
                            ' server again.
                            Assert.Equal(1, server.Requests)
                            ' With the listener stopped, the next click meets an unreachable
                            ' server, and exactly one message must be shown for it.
                            server.Dispose()
                            main.BTN_update.PerformClick()
                            Assert.Single(TestProgram.Messages)
                            main.Close()
                        End Sub)
        ' This marker file makes the next start announce the finished update with version V.1.0.
        ' After the run, the test checks that the file was removed.
        File.WriteAllText(Path.Combine(TestProgram.Dir, "Update.done"), "")
        TestProgram.Run(Sub()
                            TestProgram.Start()
                            Assert.Contains(TestProgram.Messages, Function(m) m.Contains("Update auf neue Version V.1.0 erfolgreich beendet"))
                        End Sub)
        Assert.False(File.Exists(Path.Combine(TestProgram.Dir, "Update.done")))
    End Sub

End Class
