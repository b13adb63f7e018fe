' Counts characters and words in Office documents and PDFs by gathering their text and letting
' Word measure it. Count picks a format-specific subclass through createCounter. That subclass's
' ExtractText feeds each piece of text through addString into the shared countText buffer,
' optionally mirroring it to a log file. Count then pastes the buffer into a temporary Word
' document, and countByWordStat reads Word's statistics into the shared CountResult. All this
' state is shared, so each Count call resets it and calls must not overlap.
Imports Word = Microsoft.Office.Interop.Word
Imports System.IO
Imports System.ComponentModel

Public MustInherit Class Counter
    Protected Shared sw As StreamWriter
    Protected Shared countText As String = ""
    Protected Shared result As CountResult
    Protected Shared worker As BackgroundWorker
    Public Shared Function Count(ByVal fileName As String, ByVal wk As BackgroundWorker)
        ' Reset per file; subclasses and addString reach the worker and the result through these
        ' shared fields.
        countText = ""
        worker = wk
        result = New CountResult
        result.FileName = fileName

        If My.Settings.TextLog = True Then
            ' The log is named after the input with .txt appended, so report.docx logs to
            ' report.docx.txt.
            sw = New StreamWriter(fileName + ".txt")
        End If

        Try
            Dim c As Counter = createCounter(fileName)
            ' A file that could not be opened has been reported by createCounter and gives no result.
            If c Is Nothing Then Return Nothing
            c.ExtractText()

            ' All extracted text goes into one scratch document so Word computes the statistics in
            ' a single pass.
            Dim wd As Word.Document = New Word.Document
            Try
                wd.Range.Text = countText
                c.countByWordStat(wd)
            Finally
                ' Marking the document saved and closing with wdDoNotSaveChanges discards it
                ' without a prompt, even when counting throws.
                wd.Saved = True
                wd.Close(Word.WdSaveOptions.wdDoNotSaveChanges)
                If System.Runtime.InteropServices.Marshal.IsComObject(wd) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(wd)
            End Try
        Catch ex As Exception
            Throw
        Finally
            If My.Settings.TextLog = True Then
                sw.Close()
            End If
        End Try

        Return result
    End Function

    Protected Sub countByWordStat(ByVal wd As Word.Document)
        With result
            ' The result is new for each Count and this runs once, so these additions end up as
            ' the totals; the setters ignore negative values.
            .Chars += wd.ComputeStatistics(Word.WdStatistic.wdStatisticCharacters)
            .CwithS += wd.ComputeStatistics(Word.WdStatistic.wdStatisticCharactersWithSpaces)
            .ZenChars += wd.ComputeStatistics(Word.WdStatistic.wdStatisticFarEastCharacters)
            .Words += wd.ComputeStatistics(Word.WdStatistic.wdStatisticWords)
        End With


    End Sub

    Private Shared Function createCounter(ByVal fileName As String) As Counter
        Try
            ' Stripping trailing x and m folds newer extensions onto the old ones: "Deck.PPTX"
            ' becomes "deck.ppt" and gets a PPTCounter. PDF is checked on the untrimmed name.
            Dim ext As String = fileName.ToLower.TrimEnd("x"c, "m"c)
            If ext.EndsWith(".doc") Then
                Return New DOCCounter(fileName)
            End If
            If ext.EndsWith(".xls") Then
                Return New XLSCounter(fileName)
            End If
            If ext.EndsWith(".ppt") Then
                Return New PPTCounter(fileName)
            End If
            If fileName.ToLower.EndsWith(".pdf") Then
                Return New PDFCounter(fileName)
            End If
        Catch
            ' Subclass constructors open the file, so a failure to open it lands here. An
            ' unsupported extension returns Nothing without a message.
            MsgBox("オブジェクトの取得に失敗しました" + " ファイル:" & fileName)
        End Try
        Return Nothing
    End Function

    Public MustOverride Sub ExtractText()

    Protected Sub addString(ByVal str As String)
        If My.Settings.TextLog = True Then
            sw.Write(str + vbCrLf)
        End If
        countText += str + vbCrLf

        ' Cancellation is checked after every added piece of text, so a long document stops at the
        ' next string rather than at the end.
        If worker.CancellationPending = True Then
            worker.ReportProgress(0, System.IO.Path.GetFileName(result.FileName) & "を処理中にカウントを中止しました")
            If My.Settings.TextLog = True Then
                sw.Close()
            End If
            Throw New OperationCanceledException
        End If
    End Sub
End Class

''' <summary>
''' Holds one file's counts. Values are untyped and backed by nullable fields, so a count that was
''' never set reads as Nothing.
''' </summary>
Public Class CountResult
    Private _chars As Nullable(Of Integer)
    Private _cwiths As Nullable(Of Integer)
    Private _words As Nullable(Of Integer)
    Private _hanWords As Nullable(Of Integer)
    Private _zenChars As Nullable(Of Integer)
    Private _fn As String

    Public Property CwithS()
        Get
            If _cwiths.HasValue Then
                Return _cwiths
            End If
            Return Nothing
        End Get
        Set(ByVal value)
            ' A negative value is silently dropped and the previous value is kept.
            If value < 0 Then Exit Property
            _cwiths = value
        End Set
    End Property
    Public Property Chars()
        Get
            If _chars.HasValue Then
                Return _chars
            End If
            Return Nothing
        End Get
        Set(ByVal value)
            If value < 0 Then Exit Property
            _chars = value
        End Set
    End Property
    Public Property ZenChars()
        Get
            If _zenChars.HasValue Then
                Return _zenChars
            End If
            Return Nothing
        End Get
        Set(ByVal value)
            If value < 0 Then Exit Property
            _zenChars = value
        End Set
    End Property
    Public Property Words()
        Get
            If _words.HasValue Then
                Return _words
            End If
            Return Nothing
        End Get
        Set(ByVal value)
            If value < 0 Then Exit Property
            _words = value
        End Set
    End Property
    Public ReadOnly Property HanWords()
        Get
            If (Words Is Nothing OrElse ZenChars Is Nothing) Then Return Nothing
            ' Words minus full-width characters, e.g. 120 words with 80 full-width characters
            ' gives 40.
            Return Words - ZenChars
        End Get
    End Property
    Public Property FileName()
        Get
            Return _fn
        End Get
        Set(ByVal value)
            _fn = value
        End Set
    End Property
End Class
