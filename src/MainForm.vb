' Counts words and characters in Office and PDF files dropped on the window, adds one row per file
' to ListView1 and keeps running totals in Stat. A drop passes its DragEventArgs to
' BackgroundWorker1. DoWork walks the dropped files and folders, filters them, and calls
' Counter.Count for each file. Status text and results go back to the UI thread through
' ReportProgress, where ProgressChanged adds rows and totals. RunWorkerCompleted then restores
' what SetWaitingState changed. Button1 cancels a running count and clears everything when idle,
' and a version check at load can show an update notice.
Imports System.Text
Imports System.Text.RegularExpressions

Public Class MainForm
    ''' <summary>
    ''' Keyed by full path, holding True once a file has been counted. Button1_Click clears it, so
    ''' after a clear the same files can be counted again.
    ''' </summary>
    Dim listData As New Hashtable
    ''' <summary>
    ''' Declared WithEvents so that _WebClient_DownloadStringCompleted receives the result of the
    ''' version download started in MainForm_Load.
    ''' </summary>
    Dim WithEvents _WebClient As New System.Net.WebClient()

    Private Sub Button1_Click(sender As System.Object,
                              e As System.EventArgs) Handles Button1.Click, _
                                                             全消去AToolStripMenuItem.Click
        ' The same button acts as a stop button during a count, because SetWaitingState relabels
        ' and enables it. Cancelling only asks the worker to stop, and the controls are restored
        ' in RunWorkerCompleted.
        If BackgroundWorker1.IsBusy Then
            BackgroundWorker1.CancelAsync()
        Else
            ' The rows, the totals and the record of counted paths are cleared together, so the
            ' totals keep matching the listed rows.
            ListView1.Items.Clear()
            Stat.Clear()
            listData.Clear()
            全消去AToolStripMenuItem.Enabled = False
            Button1.Enabled = False
            ToolStripStatusLabel1.Text = ""
            ErrorNotifyLabel.Text = ""
            ErrorNotifyLabel.Visible = False
            Me.Text = "JCount"
        End If
    End Sub

#Region "ドラッグ＆ドロップ処理"
    Private Sub ListView1_DragDrop(sender As Object,
                                   e As System.Windows.Forms.DragEventArgs) _
                                             Handles ListView1.DragDrop, _
                                                     Panel2.DragDrop, _
                                                     SplitContainer1.Panel2.DragDrop, _
                                                     Me.DragDrop

        ' A drop while a count runs is ignored: the worker takes one drop at a time.
        If BackgroundWorker1.IsBusy Then Return

        ' ドラッグアンドドロップ直後最初のフォーム操作は;
        ToolTip1.SetToolTip(ListView1, "") ' (1)ツールチップの消去

        ' The waiting state is set before the worker starts, so the stop button is already usable
        ' when the first progress report arrives.
        SetWaitingState()

        ' The whole DragEventArgs becomes e.Argument, and setItemList reads the dropped paths from
        ' it on the worker thread.
        BackgroundWorker1.RunWorkerAsync(e) ' (２)バックグラウンド処理の起動

        ' (３)バックグラウンドで読んでいるsetItemList()の中から
        '     フォームの更新のためのBackgroundWorker1.ReportProgressを
        '     呼び、(４)BackgroundWorker1_ProgressChangedでその処理を実行
    End Sub

    ''' <summary>
    ''' Puts the form into the running state that BackgroundWorker1_RunWorkerCompleted later undoes.
    ''' </summary>
    Private Sub SetWaitingState()
        ' カーソルを砂時計に
        Me.UseWaitCursor = True

        ' コントロールの無効化
        CheckBox1.Enabled = False
        CheckBox2.Enabled = False

        ' ボタンを中止ボタンに書き換え
        Button1.UseWaitCursor = False
        Button1.Text = " 中止 "
        Button1.ImageKey = "stop"
        Button1.Enabled = True

        ' ステータスバー初期化
        ToolStripStatusLabel1.Text = ""
        ToolStripProgressBar1.Visible = True
        ErrorNotifyLabel.Text = ""
        ErrorNotifyLabel.ToolTipText = ""
        ErrorNotifyLabel.Visible = False

        Me.Text = "JCount - カウント中..."
    End Sub

    ''' <summary>
    ''' The dropped paths are taken from the FileDrop data. A folder is searched with all of its
    ''' subfolders, and every file found goes through setItemInfo. A path that is neither an
    ''' existing folder nor an existing file is skipped.
    ''' </summary>
    Private Sub setItemList(e As System.Windows.Forms.DragEventArgs)
        Dim strArray As String() =
            CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        Dim fileName As String
        Dim childName As String

        For Each fileName In strArray
            ' The separator is appended before the test, and the search then starts from the path
            ' with that separator added.
            If IO.Directory.Exists(fileName & IO.Path.DirectorySeparatorChar) Then
                ' ディレクトリだった時の処理
                fileName &= IO.Path.DirectorySeparatorChar

                ' ファイル一覧を取得
                For Each childName In IO.Directory.GetFiles(fileName, "*.*",
                    IO.SearchOption.AllDirectories)
                    ' Each file is filtered and counted one at a time on the worker thread. The
                    ' form is updated only through ReportProgress.
                    setItemInfo(childName)
                Next
            ElseIf IO.File.Exists(fileName) Then
                ' ファイルだった時の処理
                setItemInfo(fileName)
            End If
        Next
    End Sub

    Private Sub setItemInfo(fileName As String)
        ' Accepts ppt, doc and xls with an optional x or m suffix, and pdf, in any case. For
        ' example, "a.DOCX" and "b.pptm" pass, but "c.txt" and "d.xlsb" do not. Being Static, the
        ' regex is built once and reused across calls.
        Static fileRegex As New Regex(".+\.(ppt(x|m)?|doc(x|m)?|xls(x|m)?|pdf)$",
                                      RegexOptions.IgnoreCase)

        ' Rejected files are dropped silently, with no row and no progress report.
        If Not fileRegex.Match(fileName).Success Then Return
        If IO.File.GetAttributes(fileName) _
               And IO.FileAttributes.Hidden Then Return
        ' A missing key gives Nothing, which CBool turns into False. Keys are full paths and are
        ' added here once a file is counted, so a file already listed, or met earlier in the same
        ' drop, is not counted again.
        If CBool(listData.Item(fileName)) Then Return

        ' Progress 0 with a String state makes ProgressChanged reset the bar and show the file
        ' name in the status bar.
        BackgroundWorker1.ReportProgress(0, "カウント中：" &
                        IO.Path.GetFileName(fileName))
        ' The worker is passed in so the count can report through it. Exceptions raised here end
        ' the run in DoWork.
        Dim result As CountResult = Counter.Count(fileName,
                                                  BackgroundWorker1)
        ' Only a non-Nothing result is recorded, so a file that produced no result can be tried
        ' again in a later drop.
        If result IsNot Nothing Then listData.Item(fileName) = True
        ' Progress 100 is reported even for a Nothing result. ProgressChanged then only fills the
        ' bar and adds no row.
        BackgroundWorker1.ReportProgress(100, result)
    End Sub

    Private Sub ListView1_DragEnter(sender As Object,
                                    e As System.Windows.Forms.DragEventArgs) _
                                             Handles ListView1.DragEnter, _
                                                     Panel2.DragEnter, _
                                                     SplitContainer1.Panel2.DragEnter, _
                                                     Me.DragEnter
        ' ドラッグされているものがファイルかディレクトリの時
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' ドロップを受け入れる
            e.Effect = DragDropEffects.Copy
        Else
            ' ドロップを受け入れない
            e.Effect = DragDropEffects.None
        End If
    End Sub
#End Region

    Private Sub 終了XToolStripMenuItem_Click(sender As System.Object,
                                              e As System.EventArgs) _
                                            Handles 終了XToolStripMenuItem.Click
        ' フォームを閉じる
        Me.Close()
    End Sub

    Private Sub バージョン情報AToolStripMenuItem_Click(sender As System.Object,
                                            e As System.EventArgs) _
                                            Handles バージョン情報AToolStripMenuItem.Click
        ' The minor number is padded to two digits, so version 1.5 shows as "1.05".
        MsgBox(My.Application.Info.ProductName + " version " +
               My.Application.Info.Version.Major.ToString + "." +
               My.Application.Info.Version.Minor.ToString("D2") + vbCr + vbCr +
               My.Application.Info.Copyright, , "JCountについて")
    End Sub

    Private Sub CheckBox1_Click(sender As System.Object,
                          e As System.EventArgs) Handles CheckBox1.Click
        ' Mono's binding does not follow the setting's PropertyChanged: the rows' tips are switched here too.
        ListView2.ShowItemToolTips = CheckBox1.Checked
        ' Unchecking removes ToolTip1's tips at once. Checking only shows the message, since the
        ' other tips come back after a restart.
        If CheckBox1.Checked Then
            MsgBox("全ての説明を表示するには一度JCountを終了させて下さい")
        Else
            ToolTip1.RemoveAll()
        End If
    End Sub

    Private Sub 改版履歴ToolStripMenuItem_Click(sender As System.Object,
                                     e As System.EventArgs) _
                                    Handles 改版履歴ToolStripMenuItem.Click
        ' A relative path, resolved against the current working directory. Mono hands no document
        ' to the desktop's opener, so xdg-open is called where the platform is not Windows.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then Process.Start("history.txt") Else Process.Start("xdg-open", "history.txt")
    End Sub

#Region "BackgroundWorker1"
    Private Sub BackgroundWorker1_DoWork(sender As System.Object,
                           e As System.ComponentModel.DoWorkEventArgs) _
                       Handles BackgroundWorker1.DoWork
        ' Only these two exceptions mark the run as cancelled. Any other exception ends the work
        ' and reaches RunWorkerCompleted as e.Error, which shows it.
        Try
            ' e.Argument is the DragEventArgs passed in by the drop handler.
            setItemList(e.Argument)
        Catch ex As OperationCanceledException
            e.Cancel = True
        Catch ex As ApplicationException
            e.Cancel = True
        End Try
    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(sender As System.Object,
                            e As System.ComponentModel.ProgressChangedEventArgs) _
                        Handles BackgroundWorker1.ProgressChanged
        ' The bar is set before the state is examined, so a Nothing state still moves it.
        ToolStripProgressBar1.Value = e.ProgressPercentage

        If e.UserState Is Nothing Then
            Return
        ElseIf TypeOf e.UserState Is String Then
            ToolStripStatusLabel1.Text = CStr(e.UserState)
        ElseIf TypeOf e.UserState Is Exception Then
            ' An exception passed as the state is shown on the error label. Its "MoreMessage" Data
            ' entry, with trailing whitespace trimmed, becomes the tooltip that
            ' ErrorNotifyLabel_Click displays.
            Dim ex As Exception = DirectCast(e.UserState, Exception)
            ErrorNotifyLabel.Text = ex.Message
            ErrorNotifyLabel.Visible = True
            ErrorNotifyLabel.ToolTipText =
                 DirectCast(ex.Data("MoreMessage"), String).TrimEnd
        Else
            Dim result As CountResult = DirectCast(e.UserState, CountResult)
            Dim fullPath As String = CStr(result.FileName)

            Dim item As ListViewItem

            ' Columns hold the file name, the five counts and the folder. The full path serves as
            ' both the image key and, on the next line, the item name.
            item = ListView1.Items.Add(New ListViewItem(New String() {IO.Path.GetFileName(fullPath),
                            result.HanWords, result.Words, result.Chars,
                            result.ZenChars, result.CwithS,
                            IO.Path.GetDirectoryName(fullPath)}, fullPath))
            item.Name = fullPath

            ' Each file's figures are added to the totals under these five keys, matching the
            ' columns of its row.
            Stat.Item("単語") += result.Words

            Stat.Item("文字と空白") += result.CwithS

            Stat.Item("文字") += result.Chars

            Stat.Item("全角と半ｶﾅ") += result.ZenChars

            Stat.Item("半角英数単語") += result.HanWords

        End If
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As System.Object,
                              e As System.ComponentModel.RunWorkerCompletedEventArgs) _
                          Handles BackgroundWorker1.RunWorkerCompleted
        ' The count includes rows from earlier drops, because the list is only cleared by Button1.
        Dim count As Integer = ListView1.Items.Count

        ' A failure is shown on the error label, as a slide's error is, and is no completion.
        If e.Error IsNot Nothing Then
            ErrorNotifyLabel.Text = e.Error.Message
            ErrorNotifyLabel.ToolTipText = e.Error.Message
            ErrorNotifyLabel.Visible = True
        End If

        ' カーソルを元に戻す
        If e.Error Is Nothing And Not e.Cancelled And count <> 0 Then
            ToolStripStatusLabel1.Text = "カウント完了"
            Me.Text = "JCount - カウント完了"
        Else
            Me.Text = "JCount" 'タイトルバー原状復帰
        End If
        Me.UseWaitCursor = False

        ' ボタンを全消去ボタンに書き換え
        Button1.Text = "全消去"
        Button1.ImageKey = "cross"
        ' The clear menu item is enabled only when the status bar shows text. Otherwise the button
        ' is disabled and nothing is waiting to be cleared.
        If ToolStripStatusLabel1.Text <> "" Then
            全消去AToolStripMenuItem.Enabled = True
        Else
            Button1.Enabled = False
        End If

        ' コントロールの有効化
        CheckBox1.Enabled = True
        CheckBox2.Enabled = True

        ToolStripProgressBar1.Visible = False
    End Sub

    Private Sub MainForm_FormClosing(
                          sender As Object,
                          e As System.Windows.Forms.FormClosingEventArgs) _
                      Handles Me.FormClosing
        ' While a count runs, Cancel in the message box keeps the form open. OK falls through to
        ' the Else branch, which stops the worker.
        If BackgroundWorker1.IsBusy AndAlso
                MsgBox("実行中のカウントを中止して終了します",
                       vbCritical Or vbQuestion Or vbOKCancel) = MsgBoxResult.Cancel Then
            e.Cancel = True
        Else
            ' The loop pumps messages so that RunWorkerCompleted can run and IsBusy can turn False
            ' before the form closes.
            BackgroundWorker1.CancelAsync()
            While BackgroundWorker1.IsBusy
                Application.DoEvents()
            End While
        End If
    End Sub
#End Region

    Private Sub MainForm_Load(
                      sender As System.Object,
                      e As System.EventArgs) Handles MyBase.Load

        ' Without a network the check is skipped, and no notice can appear.
        If My.Computer.Network.IsAvailable Then
            ' バージョンチェックのためにhttpアクセス
            _WebClient.Encoding = Encoding.UTF8

            ' URLからダウンロードした内容を取得するイベント
            _WebClient.DownloadStringAsync(
                New Uri("http://software.example/jcount/latest.txt"))
        End If
    End Sub

    Private Sub _WebClient_DownloadStringCompleted(
                      sender As Object,
                      e As System.Net.DownloadStringCompletedEventArgs) _
                            Handles _WebClient.DownloadStringCompleted
        ' A failed download is ignored, and the user is not told.
        If Not e.Error Is Nothing Then Return

        Dim versionRegex As New Regex("(\d+)\.(\d+)")
        ' Only the first "digits.digits" pair in the text is used. For example, "1.06" gives major
        ' 1 and minor 6.
        Dim m As Match = versionRegex.Match(e.Result.Trim)
        If Not m.Success Then Return

        Dim major As Integer = CInt(m.Groups(1).Value)
        Dim minor As Integer = CInt(m.Groups(2).Value)

        ' Any difference from the running version shows the notice, including an older one.
        ' Because numbers are compared, "1.5" and "1.05" count as equal.
        With My.Application.Info.Version
            If .Minor = minor AndAlso
                    .Major = major Then Return
        End With

        ' The notice shows the whole downloaded text, trimmed at its end, and not only the matched
        ' numbers.
        UpdateNotifyLabel.Text = "JCount " &
            e.Result.TrimEnd & " がリリースされました！"
        UpdateNotifyLabel.Visible = True
    End Sub

    Private Sub 更新をチェックUToolStripMenuItem_Click(
                      sender As System.Object,
                      e As System.EventArgs) _
                            Handles 更新をチェックUToolStripMenuItem.Click, _
                                    UpdateNotifyLabel.Click

        ' As for history.txt, xdg-open opens the page where the platform is not Windows.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then Process.Start("http://software.example/jcount/") Else Process.Start("xdg-open", "http://software.example/jcount/")
    End Sub

    Private Sub コピーCToolStripMenuItem_Click(
                      sender As Object,
                      e As System.EventArgs) _
                            Handles コピーCToolStripMenuItem.Click, _
                                    ToolStripMenuItem2.Click

        ' Only the list that has focus inside SplitContainer1 is copied. Focus anywhere else, or
        ' no selected rows, leaves the clipboard unchanged.
        Dim current As Control = SplitContainer1.ActiveControl
        If current Is Nothing Then Exit Sub
        If Not (TypeOf current Is ListView) Then Exit Sub

        Dim targetList As ListView = DirectCast(current, ListView)
        If targetList.SelectedItems.Count = 0 Then Exit Sub

        Dim outstr As String = ""
        ' Column titles go on the first line only while headers are visible. Cells are joined by
        ' tabs and lines end with CrLf, so the text pastes into a spreadsheet as a grid.
        If targetList.HeaderStyle <> ColumnHeaderStyle.None Then
            For Each ch As ColumnHeader In targetList.Columns
                outstr &= ch.Text & vbTab
            Next
            outstr = outstr.TrimEnd(CChar(vbTab)) & vbCrLf
        End If
        ' Every subitem is copied, so a ListView1 row gives seven cells, starting with the file
        ' name and ending with the folder.
        For Each lvi As ListViewItem In targetList.SelectedItems
            For Each lvsi As ListViewItem.ListViewSubItem In lvi.SubItems
                outstr &= lvsi.Text & vbTab
            Next
            outstr = outstr.TrimEnd(CChar(vbTab)) & vbCrLf
        Next
        My.Computer.Clipboard.SetText(outstr)
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object,
                      e As System.EventArgs) Handles ToolStripMenuItem1.Click,
                                                     ToolStripMenuItem3.Click
        ' Uses the same focus rule as the copy handler: nothing is selected unless a list inside
        ' SplitContainer1 is active.
        Dim current As Control = SplitContainer1.ActiveControl
        If current Is Nothing Then Exit Sub
        If Not (TypeOf current Is ListView) Then Exit Sub

        Dim targetList As ListView = DirectCast(current, ListView)

        ' Selecting each row raises ItemSelectionChanged, which enables the copy items.
        For Each lvi As ListViewItem In targetList.Items
            lvi.Selected = True
        Next
    End Sub

    Private Sub ListView1_ItemSelectionChanged(
                      sender As Object,
                      e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) _
                            Handles ListView1.ItemSelectionChanged,
                                    ListView2.ItemSelectionChanged
        ' Copy stays possible while any row of the list is still selected.
        コピーCToolStripMenuItem.Enabled = DirectCast(sender, ListView).SelectedItems.Count > 0
        ToolStripMenuItem2.Enabled = DirectCast(sender, ListView).SelectedItems.Count > 0
    End Sub

    Private Sub ListView1_Enter(sender As Object,
                      e As System.EventArgs) Handles ListView1.Enter,
                                                     ListView2.Enter

        ' Both lists share ToolStripMenuItem2, so its state is reset from the selection of
        ' whichever list has just gained focus.
        Dim targetList As ListView = DirectCast(sender, ListView)
        If targetList.SelectedItems.Count > 0 Then
            ToolStripMenuItem2.Enabled = True
        Else
            ToolStripMenuItem2.Enabled = False
        End If
    End Sub

    Private Sub オプションOToolStripMenuItem_Click(
                      sender As System.Object,
                      e As System.EventArgs) _
                            Handles オプションOToolStripMenuItem.Click
        ' The dialog is modal, so the form waits until it closes.
        OptionDialog.ShowDialog()
    End Sub

    Private Sub ErrorNotifyLabel_Click(
                      sender As Object,
                      e As System.EventArgs) Handles ErrorNotifyLabel.Click
        ' The message box shows the tooltip text, which can be longer than the label's one-line
        ' message.
        MsgBox(ErrorNotifyLabel.ToolTipText & vbCrLf & vbCrLf &
               "（[Ctrl]+[C]を押すとこのメッセージをクリップボードにコピーできます）",
               vbExclamation)
    End Sub
End Class
