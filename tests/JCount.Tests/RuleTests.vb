Imports System.ComponentModel

''' <summary>The rules, branches and error paths that the jobs rest on.</summary>
Public Class RuleTests
    Private Shared Function Count(ByVal file As String) As CountResult
        ' The worker is built with progress reporting and cancellation enabled; the untyped result
        ' is cast to CountResult, so any other type throws InvalidCastException.
        Return DirectCast(Counter.Count(file, New BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}), CountResult)
    End Function

    ''' <summary>Counts the file with the text log on and returns the log.</summary>
    Private Shared Function Logged(ByVal file As String) As String
        JCount.My.MySettings.Default.TextLog = True
        Try
            Count(file)
        Finally
            ' The setting is shared across tests, so it is switched back off in Finally even when
            ' counting throws.
            JCount.My.MySettings.Default.TextLog = False
        End Try
        ' The log is read from the counted file's path with ".txt" appended.
        Return IO.File.ReadAllText(file & ".txt")
    End Function

    <Fact>
    Public Sub CounterIsChosenByTheExtensionInAnyCaseWithOrWithoutXOrM()
        Assert.Equal(47, Count(Copy("sample.docx", "A.DOCX")).Words)
        ' The same document counts 47 words as .DOCX and as .docm, so neither letter case nor the
        ' x/m suffix changes the counter.
        Assert.Equal(47, Count(Copy("sample.docx", "b.docm")).Words)
        Assert.Equal(37, Count(Copy("sample.xlsx", "c.XLSM")).Words)
        Assert.Equal(59, Count(Copy("sample.pptx", "d.pptm")).Words)
    End Sub

    <Fact>
    Public Sub SheetCellsComeBackWholeAndBlankCellsAddNothing()
        Dim log As String = Logged(Copy("sample.xlsx"))
        ' A cell holding quotes and a tab comes back whole on one line, followed by the Japanese
        ' cell and TRUE on lines of their own.
        Assert.Contains(vbCrLf & "say ""hi""" & vbTab & "x" & vbCrLf & "日本" & vbCrLf & "TRUE" & vbCrLf, log)
        ' No empty line anywhere shows that blank cells write nothing.
        Assert.DoesNotContain(vbCrLf & vbCrLf, log)
    End Sub

    <Fact>
    Public Sub MergedTableCellsAreReadOnce()
        Dim log As String = Logged(Copy("sample.pptx"))
        ' Splitting on the merged cell's text and skipping the first piece leaves one piece per
        ' occurrence, so exactly one means it was read once.
        Assert.Single(log.Split(New String() {"結合 cell"}, StringSplitOptions.None).Skip(1))
    End Sub

    <Fact>
    Public Sub DamagedSlideStopsTheCountWithItsNumber()
        ClearAll()
        Dim file As String = Copy("damaged.pptx")
        Drop(file)
        Assert.True(OnForm(Function() Form.ErrorNotifyLabel.Visible))
        Assert.Equal("2番目のスライドの読み取り中にエラーが発生しました。", OnForm(Function() Form.ErrorNotifyLabel.Text))
        Assert.StartsWith(file & "の" & vbCrLf & "2番目のスライド", OnForm(Function() Form.ErrorNotifyLabel.ToolTipText))
        ' No row is added, and the title stays "JCount".
        Assert.Equal(0, OnForm(Function() Form.ListView1.Items.Count))
        Assert.Equal("JCount", OnForm(Function() Form.Text))
    End Sub

    <Fact>
    Public Sub FailedCountShowsItsErrorNotCompletion()
        ClearAll()
        Drop(Copy("sample.pdf"), Copy("damaged.docx"))
        Assert.True(OnForm(Function() Form.ErrorNotifyLabel.Visible))
        Assert.Equal("Missing part /word/embeddings/Microsoft_Excel_Worksheet.xlsx", OnForm(Function() Form.ErrorNotifyLabel.Text))
        ' Of the two dropped files, exactly one row is listed.
        Assert.Equal(1, OnForm(Function() Form.ListView1.Items.Count))
        Assert.Equal("JCount", OnForm(Function() Form.Text))
    End Sub
End Class
