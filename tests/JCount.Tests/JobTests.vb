Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>One test a job, through the running program.</summary>
Public Class JobTests
    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test begins by clicking the shared main
    ''' window's Button1, which empties both lists. That click only clears when no count is running,
    ''' because the same button stops a running count.
    ''' </summary>
    Public Sub New()
        ClearAll()
    End Sub

    <Fact>
    Public Sub StartOpensTheMainWindowWithItsResourcesAndSettings()
        Assert.Equal("JCount", OnForm(Function() Form.Text))
        Assert.Equal("ファイル(&F) 編集(&E) ツール(&T) ヘルプ(&H)", OnForm(Function() String.Join(" ", Form.MenuStrip1.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))))
        ' Column 0 of each of ListView2's five rows names one statistic, in the order Totals reads
        ' column 1.
        Assert.Equal("半角英数単語 単語 文字 全角と半ｶﾅ 文字と空白", String.Join(" ", Enumerable.Range(0, 5).Select(Function(i) Row(Form.ListView2, i, 0, 1))))
        Assert.Equal("cross stop", OnForm(Function() String.Join(" ", Form.ImageList1.Images.Keys.Cast(Of String))))
        Assert.Equal(JCount.My.MySettings.Default.ToolTips, OnForm(Function() Form.CheckBox1.Checked))
        Assert.Equal(JCount.My.MySettings.Default.TextLog, OnForm(Function() Form.CheckBox2.Checked))
    End Sub

    <Theory>
    <InlineData("sample.docx", "14 47 86 33 97")>
    <InlineData("canvas.docx", "6 13 28 7 32")>
    <InlineData("sample.xlsx", "18 37 90 19 97")>
    <InlineData("sample.pptx", "22 59 123 37 136")>
    <InlineData("sample.pdf", "2 9 17 7 18")>
    Public Sub DroppedFileGivesARowAndTheTotals(ByVal name As String, ByVal figures As String)
        Dim file As String = Copy(name)
        Drop(file)
        Assert.Equal(1, OnForm(Function() Form.ListView1.Items.Count))
        ' Columns 0 to 6 hold the file name, its five figures and its folder. With a single file,
        ' the totals equal its own figures.
        Assert.Equal(name & " " & figures & " " & Path.GetDirectoryName(file), Row(Form.ListView1, 0, 0, 7))
        Assert.Equal(figures, Totals())
        Assert.Equal("カウント完了", OnForm(Function() Form.ToolStripStatusLabel1.Text))
        ' The text log is off here, as the TextLog test needs one click to turn it on. So no
        ' extracted-text file may appear beside the copy.
        Assert.Empty(Directory.GetFiles(Path.GetDirectoryName(file), "*.txt"))
    End Sub

    <Fact>
    Public Sub DroppedFolderCountsItsMatchingFilesOnce()
        ' A.PDF lies in a new folder with a copy in a subfolder, a dot-named copy and two copies
        ' with other endings. Only A.PDF and sub/b.pdf may be counted, so matching ignores case,
        ' reaches into subfolders and skips the rest.
        Dim folder As String = Path.GetDirectoryName(Copy("sample.pdf", "A.PDF"))
        Copy("second.pdf", Path.Combine("sub", "b.pdf"), folder)
        Copy("sample.pdf", ".hidden.pdf", folder)
        Copy("sample.pdf", "c.pdf.bak", folder)
        Copy("sample.pdf", "d.txt", folder)
        ' A second drop while the count runs is ignored; one after it adds nothing.
        OnForm(Sub()
                   ' Both drops run within one call on the UI thread, so the worker started by the
                   ' first cannot have finished when the second arrives.
                   StartDrop(folder)
                   StartDrop(folder)
               End Sub)
        WaitIdle()
        ' This full drop comes after the count ended and must leave the rows and totals as they
        ' are.
        Drop(folder)
        Assert.Equal("A.PDF b.pdf", OnForm(Function() String.Join(" ", Form.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t))))
        ' sample.pdf gives 2 9 17 7 18 and second.pdf gives 2 5 13 3 15 (see the clipboard test),
        ' so the sums are 4 14 30 10 33.
        Assert.Equal("4 14 30 10 33", Totals())
    End Sub

    <Fact>
    Public Sub StopButtonCancelsTheCount()
        Dim folder As String = Presentations()
        OnForm(Sub()
                   ' Starting and stopping within one UI call makes the click land while the
                   ' worker is still busy with the ten presentations.
                   StartDrop(folder)
                   Assert.Equal(" 中止 ", Form.Button1.Text)
                   Raise(Form.Button1, "Click", EventArgs.Empty)
               End Sub)
        WaitIdle()
        ' The status names whichever of the ten copies was being read when the stop took effect.
        Assert.EndsWith(".pptxを処理中にカウントを中止しました", OnForm(Function() Form.ToolStripStatusLabel1.Text))
        Assert.Equal("JCount", OnForm(Function() Form.Text))
        Assert.Equal("全消去", OnForm(Function() Form.Button1.Text))
        ' Files finished before the stop stay listed, and at least one of the ten must be missing.
        Assert.InRange(OnForm(Function() Form.ListView1.Items.Count), 0, 9)
    End Sub

    <Fact>
    Public Sub ExitDuringACountAsksFirst()
        Dim folder As String = Presentations()
        ' BeginInvoke, not Invoke, because the exit item opens a modal message box and Invoke
        ' would not return until the box closed. The test thread instead polls for the box with
        ' Shown.
        Form.BeginInvoke(New Action(Sub()
                                        StartDrop(folder)
                                        Form.終了XToolStripMenuItem.PerformClick()
                                    End Sub))
        Dim box As Form = Shown()
        Assert.Equal("実行中のカウントを中止して終了します", Message(box))
        ' Ordering by length gives OK before Cancel, whatever order the box adds them in.
        Assert.Equal("OK Cancel", OnForm(Function() String.Join(" ", box.Controls.OfType(Of Button).Select(Function(b) b.Text).OrderBy(Function(t) t.Length))))
        OnForm(Sub() box.Controls.OfType(Of Button).Single(Function(b) b.Text = "Cancel").PerformClick())
        ' After Cancel the count runs to its end, so the window stays open and all ten
        ' presentations are listed.
        WaitIdle()
        Assert.True(OnForm(Function() Form.Visible))
        Assert.Equal(10, OnForm(Function() Form.ListView1.Items.Count))
        Assert.Equal("カウント完了", OnForm(Function() Form.ToolStripStatusLabel1.Text))
    End Sub

    <Fact>
    Public Sub ClearAllEmptiesBothLists()
        Drop(Copy("sample.pdf"))
        OnForm(Sub() Form.全消去AToolStripMenuItem.PerformClick())
        Assert.Equal(0, OnForm(Function() Form.ListView1.Items.Count))
        ' Five empty total cells join to four spaces.
        Assert.Equal("    ", Totals())
        Assert.False(OnForm(Function() Form.全消去AToolStripMenuItem.Enabled))
    End Sub

    <Fact>
    Public Sub CopyPutsTheSelectedRowsWithTheHeaderOnTheClipboard()
        Dim first As String = Copy("sample.pdf"), second As String = Copy("second.pdf")
        Drop(first, second)
        OnForm(Sub()
                   ' The list is focused first. After the menu item, both rows must be selected,
                   ' as the next assertion checks.
                   Form.ListView1.Select()
                   Form.ToolStripMenuItem1.PerformClick()
               End Sub)
        Assert.Equal(2, OnForm(Function() Form.ListView1.SelectedItems.Count))
        OnForm(Sub() Form.コピーCToolStripMenuItem.PerformClick())
        ' Cells are separated by tabs and every line ends with CRLF, the last one included.
        Assert.Equal("ファイル名" & vbTab & "半角英数単語" & vbTab & "単語" & vbTab & "文字" & vbTab & "全角と半ｶﾅ" & vbTab & "文字と空白" & vbTab & "フォルダ名" & vbCrLf &
                     "sample.pdf" & vbTab & "2" & vbTab & "9" & vbTab & "17" & vbTab & "7" & vbTab & "18" & vbTab & Path.GetDirectoryName(first) & vbCrLf &
                     "second.pdf" & vbTab & "2" & vbTab & "5" & vbTab & "13" & vbTab & "3" & vbTab & "15" & vbTab & Path.GetDirectoryName(second) & vbCrLf,
                     OnForm(Function() Clipboard.GetText()))
    End Sub

    <Fact>
    Public Sub TextLogWritesTheExtractedText()
        Dim file As String = Copy("sample.pdf")
        ' Raising Click toggles the checkbox as a user's click would and turns the setting on. The
        ' Finally clicks again so that later tests, which share this window, see the log off.
        OnForm(Sub() Raise(Form.CheckBox2, "Click", EventArgs.Empty))
        Try
            Assert.True(JCount.My.MySettings.Default.TextLog)
            Drop(file)
        Finally
            OnForm(Sub() Raise(Form.CheckBox2, "Click", EventArgs.Empty))
        End Try
        Assert.Equal("Hello world" & vbCrLf & "日本語のテスト" & vbCrLf & vbCrLf, IO.File.ReadAllText(file & ".txt"))
    End Sub

    <Fact>
    Public Sub ToolTipsOffRemovesThem()
        ' The test starts with tooltips on, and one click must clear both the setting and
        ' ListView2's item tooltips.
        Assert.True(OnForm(Function() Form.CheckBox1.Checked))
        OnForm(Sub() Raise(Form.CheckBox1, "Click", EventArgs.Empty))
        Try
            Assert.False(JCount.My.MySettings.Default.ToolTips)
            Assert.False(OnForm(Function() Form.ListView2.ShowItemToolTips))
        Finally
            ' Checked is set directly rather than clicked, so tooltips end on however far the test
            ' got.
            OnForm(Sub() Form.CheckBox1.Checked = True)
        End Try
    End Sub

    <Theory>
    <InlineData("1.05", True)>
    <InlineData("1.04", False)>
    Public Sub UpdateCheckShowsTheLabelForAnotherVersion(ByVal latest As String, ByVal shown As Boolean)
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, latest & vbLf)
        ' Port 0 makes the system pick a free port. The listener stops at once so that the server
        ' process can bind the same port.
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Dim port As Integer = DirectCast(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
        Using server As Process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" {2}", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UpdateServer.exe"), file, port)) With {.UseShellExecute = False})
            Try
                ' Poll until the server accepts a connection, so that the program's request cannot
                ' come before it listens.
                Do
                    Try
                        Using New TcpClient("127.0.0.1", port)
                        End Using
                        Exit Do
                    Catch ex As SocketException
                        Thread.Sleep(50)
                    End Try
                Loop
                ' Web requests without their own proxy now go to this server whatever host they
                ' name, and it answers a GET whose path ends in /latest.txt.
                WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & port)
                Dim done As New ManualResetEventSlim
                Dim f As MainForm = OnForm(Function() New MainForm)
                Dim client As WebClient = DirectCast(GetType(MainForm).GetProperty("_WebClient", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f), WebClient)
                ' The handler is added before Show, since the download may start as the form is
                ' shown and finish before a later handler existed.
                AddHandler client.DownloadStringCompleted, Sub() done.Set()
                OnForm(Sub() f.Show())
                Assert.True(done.Wait(30000))
                ' The program's version is 1.04 (see the About test), so a latest of 1.05 shows
                ' the label and 1.04 leaves it hidden.
                Assert.Equal(shown, OnForm(Function() f.UpdateNotifyLabel.Visible))
                If shown Then Assert.Equal("JCount 1.05 がリリースされました！", OnForm(Function() f.UpdateNotifyLabel.Text))
                OnForm(Sub() f.Close())
            Finally
                ' The server loops for ever, so it is killed here even when an assertion failed.
                server.Kill()
                IO.File.Delete(file)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub HelpOpensTheHistoryAndTheProductPageAndShowsTheVersion()
        Dim bin As String = NewFolder()
        Dim opened As String = Path.Combine(bin, "opened")
        ' This xdg-open script, placed first on PATH, appends its arguments as one line to the
        ' file named opened, recording what the program asked to open.
        IO.File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$@"" >> """ & opened & """" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(bin, "xdg-open") & """").WaitForExit()
        Dim search As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & Path.PathSeparator & search)
        Try
            OnForm(Sub() Form.改版履歴ToolStripMenuItem.PerformClick())
            OnForm(Sub() Form.更新をチェックUToolStripMenuItem.PerformClick())
            Dim deadline As Date = Now.AddSeconds(30)
            ' Opening may finish after the click returns, so wait up to 30 seconds for two lines.
            Do Until IO.File.Exists(opened) AndAlso IO.File.ReadAllLines(opened).Length = 2 OrElse Now > deadline
                Thread.Sleep(50)
            Loop
        Finally
            Environment.SetEnvironmentVariable("PATH", search)
        End Try
        ' Sorted, since the two opens may arrive in either order.
        Assert.Equal({"history.txt", "http://software.example/jcount/"}, IO.File.ReadAllLines(opened).OrderBy(Function(l) l))
        ' BeginInvoke, since the About box is modal and would block an Invoke.
        Form.BeginInvoke(New Action(Sub() Form.バージョン情報AToolStripMenuItem.PerformClick()))
        Dim box As Form = Shown()
        Assert.Equal("JCountについて", OnForm(Function() box.Text))
        Assert.Equal("JCount version 1.04" & vbCr & vbCr & "Copyright © JCount", Message(box))
        OnForm(Sub() box.Controls.OfType(Of Button).Single().PerformClick())
    End Sub

    <Fact>
    Public Sub OptionsOpensTheOptionDialog()
        ' The menu item is disabled, and a disabled item raises no Click: its handler is called as the event would call it.
        Dim handler As Reflection.MethodInfo = GetType(MainForm).GetMethod("オプションOToolStripMenuItem_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        ' The handler runs through BeginInvoke so that the modal dialog it opens does not block
        ' the test thread.
        Form.BeginInvoke(New Action(Sub() handler.Invoke(Form, New Object() {Form.オプションOToolStripMenuItem, EventArgs.Empty})))
        Dim dialog As OptionDialog = DirectCast(Shown(), OptionDialog)
        OnForm(Sub() dialog.Cancel_Button.PerformClick())
        ' Cancel hides the dialog, and its DialogResult is read only once it is no longer visible.
        Do While OnForm(Function() dialog.Visible)
            Thread.Sleep(20)
        Loop
        Assert.Equal(DialogResult.Cancel, OnForm(Function() dialog.DialogResult))
    End Sub
End Class
