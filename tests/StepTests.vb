''' <summary>
''' Each step of the toolbox doing its work in a map.
''' </summary>
Public Class StepTests

    ''' <summary>
    ''' The parser rewrites the very file it is given, so the assert reads sFile back rather than
    ''' looking for a new output file.
    ''' </summary>
    <Fact>
    Public Sub FileParserReplacesByRegularExpression()
        Using t As New TempFolder
            Dim m As New MapBuilder
            Dim sFile As String = t.File("p.txt", "10-20 and 3-4")
            m.Link(cBaseLink.eLinkType.PASS, m.Add(Of cFileNode)(, , sFile), m.Add(Of cFileParser)(, Sub(p)
                                                                                                          ' Each match captures two runs of digits, and $2-$1
                                                                                                          ' writes them back swapped, so "10-20" becomes
                                                                                                          ' "20-10" and "3-4" becomes "4-3"; the expected text
                                                                                                          ' shows every match is replaced, not only the first.
                                                                                                          p.SearchFor = "(\d+)-(\d+)"
                                                                                                          p.ReplaceWith = "$2-$1"
                                                                                                      End Sub))
            m.Run()
            Assert.Equal("20-10 and 4-3", File.ReadAllText(sFile))
        End Using
    End Sub

    <Fact>
    Public Sub FileSystemEventReportsAChangeAndATimeOut()
        Using t As New TempFolder
            Dim m As New MapBuilder
            ' The map holds this single unlinked step, so m.Log(0) is the only log line there is
            ' to check.
            m.Add(Of cFileSystemEvent)("Watch", Sub(w)
                                                     w.Folder = t.Path
                                                     w.ChangeType = WatcherChangeTypes.Created
                                                 End Sub)
            ' Run blocks until the watch sees a change, so it runs on a worker task while this
            ' thread creates the file.
            Dim oRun As Task = Task.Run(AddressOf m.Run)
            ' The one-second pause lets the watch begin before new.txt appears, so the file's
            ' creation happens while it is watching.
            Threading.Thread.Sleep(1000)
            t.File("new.txt")
            ' Wait returns False if Run is still blocked after 15 seconds, which fails the test
            ' instead of hanging it.
            Assert.True(oRun.Wait(15000))
            Assert.Contains("new.txt", m.Log(0))
            Assert.EndsWith("ensSuccess", m.Log(0))

            ' A second map watches the same folder, but nothing is created this time; a TimeOut of
            ' 300 makes the step give up, logging "Time Out" with an empty third field and a
            ' failure status.
            Dim m2 As New MapBuilder
            m2.Add(Of cFileSystemEvent)("Watch", Sub(w)
                                                      w.Folder = t.Path
                                                      w.TimeOut = 300
                                                  End Sub)
            m2.Run()
            Assert.Equal("Watch|Time Out||ensFailure", m2.Log(0))
        End Using
    End Sub

    <Fact>
    Public Sub TimerEventWaitsItsTimeout()
        Dim m As New MapBuilder
        m.Add(Of cTimerEvent)("Timer", Sub(s) s.Timeout = 500)
        ' The stopwatch spans the whole Run, so the assert proves the step blocked for at least
        ' its 500 ms timeout rather than returning at once.
        Dim oWatch As Stopwatch = Stopwatch.StartNew()
        m.Run()
        Assert.True(oWatch.ElapsedMilliseconds >= 500)
        Assert.StartsWith("Timer|Timer fired at", m.Log(0))
    End Sub

    <Theory>
    <InlineData("exit 0", "ensSuccess")>
    <InlineData("exit 3", "ensFailure")>
    Public Sub LaunchJudgesTheExitCode(ByVal sScript As String, ByVal sStatus As String)
        Dim m As New MapBuilder
        m.Add(Of cLaunch)("Launch", Sub(l)
                                        l.Application = "/bin/sh"
                                        ' The script is wrapped in double quotes so that sh -c
                                        ' receives it as one argument; "exit 0" is expected to log
                                        ' success and "exit 3" failure, so the status follows the
                                        ' process exit code.
                                        l.Parameters = "-c """ & sScript & """"
                                    End Sub)
        m.Run()
        Assert.EndsWith(sStatus, m.Log(0))
    End Sub

    <Fact>
    Public Sub FtpFolderUploadsAFileAndAFolderTree()
        ' The FTP server writes uploads into oServer.Root, so the results are checked by reading
        ' files straight from disk.
        Using t As New TempFolder, oServer As New TestServer("ftp")
            Dim m As New MapBuilder
            Dim oFtp As Node = m.Add(Of cFTPFolder)("FTP", Sub(f)
                                                                f.Server = "127.0.0.1"
                                                                f.Port = oServer.Port
                                                                f.UserName = "anonymous"
                                                                f.Password = "test"
                                                                f.DefaultPath = "/up"
                                                                f.KeepSourceFolderName = True
                                                            End Sub)
            t.File("tree/a.txt", "a") : t.File("tree/sub/b.txt", "b")
            ' The folder node and the file node both feed the same FTP step; with
            ' KeepSourceFolderName set, the folder's files land under up/tree/ with sub/ kept,
            ' while the single file lands directly in /up.
            m.Link(cBaseLink.eLinkType.COPY, m.Add(Of cFolderNode)(, , t.Child("tree")), oFtp)
            m.Link(cBaseLink.eLinkType.COPY, m.Add(Of cFileNode)(, , t.File("one.txt", "1")), oFtp)
            m.Run()
            Assert.Equal("1", File.ReadAllText(Path.Combine(oServer.Root, "up/one.txt")))
            Assert.Equal("a", File.ReadAllText(Path.Combine(oServer.Root, "up/tree/a.txt")))
            Assert.Equal("b", File.ReadAllText(Path.Combine(oServer.Root, "up/tree/sub/b.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub ZipThenMoveIntoUnpackAFolderTree()
        Using t As New TempFolder
            Dim m As New MapBuilder
            t.File("tree/a.txt", "a") : t.File("tree/sub/b.txt", "b")
            Dim oZip As Node = m.Add(Of cZIP)()
            m.Link(cBaseLink.eLinkType.COPY, m.Add(Of cFolderNode)(, , t.Child("tree")), oZip)
            ' The MOVE link from the zip to the extraction is expected to leave no tree.zip
            ' behind, and the unpacked files sit directly under out/ without the tree folder name.
            m.Link(cBaseLink.eLinkType.MOVE, oZip, m.Add(Of cExtraction)(, Sub(x) x.Folder = t.Child("out")))
            m.Run()
            Assert.False(File.Exists(t.Child("tree.zip")))
            Assert.Equal("a", File.ReadAllText(t.Child("out/a.txt")))
            Assert.Equal("b", File.ReadAllText(t.Child("out/sub/b.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteRemovesAFileAndAFolder()
        Using t As New TempFolder
            Dim m As New MapBuilder
            Dim sFile As String = t.File("gone.txt")
            ' dir holds a file, so deleting the folder must remove a directory that is not empty.
            t.File("dir/inner.txt")
            ' Two separate delete steps, one fed by a COPY link and one by a MOVE link; both
            ' targets are expected gone, so either link type leads to the deletion.
            m.Link(cBaseLink.eLinkType.COPY, m.Add(Of cFileNode)(, , sFile), m.Add(Of cDelete)())
            m.Link(cBaseLink.eLinkType.MOVE, m.Add(Of cFolderNode)(, , t.Child("dir")), m.Add(Of cDelete)())
            m.Run()
            Assert.False(File.Exists(sFile))
            Assert.False(Directory.Exists(t.Child("dir")))
        End Using
    End Sub

    <Fact>
    Public Sub CommandOutputFlowsOnAndAFailingCommandFails()
        Using t As New TempFolder
            Dim m As New MapBuilder
            ' %1 is replaced with the incoming path, and the quotes keep "a space.txt" together as
            ' one argument to cat.
            Dim oCat As Node = m.Add(Of cCommandPrompt)("Cat", Sub(c) c.Command = "cat ""%1""")
            ' The file's content is itself a path, so cat's output becomes the value handed on.
            m.Link(cBaseLink.eLinkType.PASS, m.Add(Of cFileNode)(, , t.File("a space.txt", "/tmp/from-command")), oCat)
            ' The SUCCESS link carries the command's output forward, so Next's FileName of "%1"
            ' resolves to "/tmp/from-command", as the log assert expects.
            m.Link(cBaseLink.eLinkType.SUCCESS, oCat, m.Add(Of cFileNode)("Next", Sub(f) f.FileName = "%1"))
            ' This command is not linked to anything; exiting with 4 is expected to log the exit
            ' code together with a failure status.
            m.Add(Of cCommandPrompt)("Fail", Sub(c) c.Command = "exit 4")
            m.Run()
            ' With several steps in the map, the log is searched for matching lines rather than
            ' read at fixed positions.
            Assert.Contains("Next|/tmp/from-command||ensSuccess", m.Log)
            Assert.Contains(m.Log, Function(s) s.StartsWith("Fail|exit 4|Process exited with Code : 4") AndAlso s.EndsWith("ensFailure"))
        End Using
    End Sub

    <Fact>
    Public Sub EmailSendsTheIncomingFileAsAnAttachmentAndAMoveRemovesIt()
        Using t As New TempFolder, oServer As New TestServer("smtp")
            Dim m As New MapBuilder
            Dim sFile As String = t.File("report.txt", "numbers"), sKept As String = t.File("kept.txt")
            Dim oMail As Node = m.Add(Of cEmail)("Mail", Sub(e)
                                                             e.Server = "127.0.0.1"
                                                             e.Port = oServer.Port
                                                             e.From = "savvy@example.test"
                                                             e.To = "user@example.test"
                                                         End Sub)
            ' The MOVE link sends report.txt and then removes it, while the COPY link sends
            ' kept.txt and leaves it in place.
            m.Link(cBaseLink.eLinkType.MOVE, m.Add(Of cFileNode)(, , sFile), oMail)
            m.Link(cBaseLink.eLinkType.COPY, m.Add(Of cFileNode)(, , sKept), oMail)
            m.Run()
            Assert.EndsWith("ensSuccess", m.Log(1))
            ' The sent mail no longer holds its attachment open.
            Using New FileStream(sKept, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            End Using
            ' WaitForOutput polls for up to ten seconds until the mail sink has printed a message
            ' naming report.txt, then returns everything the server printed.
            Dim sMail As String = oServer.WaitForOutput("report.txt")
            Assert.Contains("user@example.test", sMail)
            Assert.Contains("name=report.txt", sMail)
            ' The attachment travels base64-encoded inside the mail, so the expected text is
            ' "numbers" encoded the same way.
            Assert.Contains(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("numbers")), sMail)
            Assert.False(File.Exists(sFile))
        End Using
    End Sub

    <Fact>
    Public Sub WebDownloadSavesAFileAndAMissingUrlFails()
        Using t As New TempFolder, oServer As New TestServer("http")
            ' The served name contains a space, which the URL spells as %20, so the download has
            ' to request the escaped path to find the file.
            File.WriteAllText(Path.Combine(oServer.Root, "a page.txt"), "served")
            Dim m As New MapBuilder
            m.Add(Of cWebDownload)("Get", Sub(w)
                                              w.Url = "http://127.0.0.1:" & oServer.Port & "/a%20page.txt"
                                              w.FileName = t.Child("page.txt")
                                          End Sub)
            ' The server has no none.txt, so http.server answers 404; this step is expected to log
            ' that code with a failure status while the first download still succeeds.
            m.Add(Of cWebDownload)("Missing", Sub(w)
                                                  w.Url = "http://127.0.0.1:" & oServer.Port & "/none.txt"
                                                  w.FileName = t.Child("none.txt")
                                              End Sub)
            m.Run()
            Assert.Equal("served", File.ReadAllText(t.Child("page.txt")))
            Assert.Contains(m.Log, Function(s) s.StartsWith("Missing|") AndAlso s.Contains("404") AndAlso s.EndsWith("ensFailure"))
        End Using
    End Sub

    <Fact>
    Public Sub VariableStoresAValueBeforeTheStepsOtherLinksRun()
        Dim m As New MapBuilder
        Dim oEcho As Node = m.Add(Of cCommandPrompt)("Echo", Sub(c) c.Command = "echo stored")
        ' The STORE link puts Echo's output into the variable Saved; Reader's "%Saved%" can only
        ' expand to "stored" if this store is done before the PASS link runs.
        m.Link(cBaseLink.eLinkType.STORE, oEcho, m.Add(Of cVariable)(, Sub(v) v.Name = "Saved"))
        m.Link(cBaseLink.eLinkType.PASS, oEcho, m.Add(Of cFileNode)("Reader", Sub(f) f.FileName = "/x/%Saved%"))
        m.Run()
        Assert.Contains("Reader|/x/stored||ensSuccess", m.Log)
    End Sub

End Class
