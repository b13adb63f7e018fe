' Counts the text of an Excel workbook, which is either bound by path through GetObject or handed
' over as an embedded sheet. ExtractText first gathers shape and chart title text. It then has
' saveAsText write each worksheet to its own Unicode tab-delimited temp file, closes the workbook
' and parses those files into cell values. The sheetFiles table, mapping sheet name to temp path,
' links those steps and the final cleanup. ExtractTextFromOLEExcelSheet instead reads cells with
' Find and leaves closing to its caller.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Office = Microsoft.Office.Core

Public Class XLSCounter
    Inherits Counter

    Private xb As Excel.Workbook

    Public Sub New(ByVal fileName As String)
        Try
            ' Opening for read and closing at once only tests access; on any failure the warning
            ' is shown and GetObject still runs.
            Dim fi As System.IO.FileStream = System.IO.File.Open(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            fi.Close()
        Catch ex As Exception
            MsgBox("OKボタンを押すと次のファイルの未保存の部分が破棄され、カウントを続行します" & vbCrLf & _
                "必要な場合は続行する前にExcelで保存操作を行ってください" & vbCrLf & vbCrLf & _
                "ファイル名：" & System.IO.Path.GetFileName(fileName) & vbCrLf & _
                "フォルダ名：" & System.IO.Path.GetDirectoryName(fileName), MsgBoxStyle.OkOnly, _
                "JCountは編集中のExcelファイルを検出しました")
        End Try
        xb = GetObject(fileName)
    End Sub

    Public Sub New(ByVal SenderXb As Excel.Workbook)
        xb = SenderXb
    End Sub

    Public Overrides Sub ExtractText()
        Dim sheetFiles As New Hashtable
        ' The alerts that saveAsText turns off are put back once the workbook is closed, because
        ' the Excel that GetObject binds to may be the user's own.
        Dim xa As Excel.Application = xb.Application
        Dim alerts As Boolean = xa.DisplayAlerts
        Try
            Try
                For Each sh As Excel.Worksheet In xb.Worksheets
                    For Each shape As Excel.Shape In sh.Shapes
                        ExtractFrom(shape)
                    Next
                    For Each chartObject As Excel.ChartObject In sh.ChartObjects
                        ExtractFrom(chartObject.Chart)
                    Next
                Next
                For Each chart As Excel.Chart In xb.Charts
                    ExtractFrom(chart)
                Next
                saveAsText(sheetFiles)
            Catch ex As OperationCanceledException
                Throw
            Finally
                xb.Close()
                ' Alerts are put back only after Close, so a workbook that saveAsText has just
                ' saved as text is closed with alerts still off.
                xa.DisplayAlerts = alerts
                If Runtime.InteropServices.Marshal.IsComObject(xb) Then Runtime.InteropServices.Marshal.ReleaseComObject(xb)
            End Try
            ExtractFromCSVFiles(sheetFiles)
        Catch ex As OperationCanceledException
            Throw
        Finally
            ' The temporary files are deleted even on failure or cancel. saveAsText enters each
            ' file as soon as it is created, so those of a save that failed part way are deleted too.
            For Each sheetFile As String In sheetFiles.Values
                My.Computer.FileSystem.DeleteFile(sheetFile)
            Next
        End Try
    End Sub

    Public Sub ExtractTextFromOLEExcelSheet()
        For Each sh As Excel.Worksheet In xb.Worksheets
            ' Cells are read in place rather than through temp files, so an embedded sheet is
            ' never saved as text or closed here.
            ExtractByFind(sh)
            For Each shape As Excel.Shape In sh.Shapes
                ExtractFrom(shape)
            Next
            For Each chartObject As Excel.ChartObject In sh.ChartObjects
                ExtractFrom(chartObject.Chart)
            Next
        Next
        For Each chart As Excel.Chart In xb.Charts
            ExtractFrom(chart)
        Next
    End Sub

    Protected Sub ExtractFrom(ByVal chart As Excel.Chart)
        If chart.HasTitle Then addString(chart.ChartTitle.Text)
        ' Only axes of the primary group are checked for titles.
        For Each ax As Excel.Axis In chart.Axes(, Excel.XlAxisGroup.xlPrimary)
            If ax.HasTitle Then addString(ax.AxisTitle.Text)
        Next
    End Sub

    Protected Sub ExtractFrom(ByVal shape As Excel.Shape)
        If shape.Type = Office.MsoShapeType.msoGroup Then
            For Each sh As Excel.Shape In shape.GroupItems
                ExtractFrom(sh)
            Next
        ElseIf shape.Type = Office.MsoShapeType.msoTextEffect Then
            addString(shape.TextEffect.Text)
        Else
            Dim length As Integer = 0
            Try
                ' A shape without a usable text frame throws here and adds nothing.
                length = shape.TextFrame.Characters.Count
            Catch ex As Runtime.InteropServices.COMException
                Exit Sub
            End Try
            Dim text As String = ""
            ' Text is read in slices of 255 characters; for 600 characters i takes 1, 256 and 511,
            ' and the last slice stops at the end.
            For i As Integer = 1 To length Step 255
                text &= shape.TextFrame.Characters(i, 255).Text
            Next
            If Not text = "" Then addString(text)
        End If
    End Sub

    Private Sub ExtractFromCSVFiles(ByVal sheetFiles As Hashtable)
        ' Empty pieces produce no match, so blank cells add nothing.
        Static splitter As New Text.RegularExpressions.Regex("[^\t]+")
        Static quote As New Text.RegularExpressions.Regex("""")
        Dim sheetsDone As Integer
        For Each key As String In sheetFiles.Keys
            ' Each sheet name is counted as text too, before its cells.
            addString(key)
            Dim lines() As String = IO.File.ReadAllLines(sheetFiles(key))
            Dim field As String = Nothing
            Dim linesDone As Integer = 0
            For Each lineContent As String In lines
                Dim pieces As Text.RegularExpressions.MatchCollection = splitter.Matches(lineContent)
                Dim i As Integer
                For i = 0 To pieces.Count - 1
                    field &= pieces(i).Value
                    ' Excel's text export quotes a cell holding tabs, line breaks or quotes, so an
                    ' odd quote count means the cell is still open. If this is the line's last
                    ' piece, the break fell inside the cell; otherwise a tab did. For example
                    ' "a<tab>b" splits into "a and b"; the first gets a tab appended, and the
                    ' second closes the cell.
                    If i = pieces.Count - 1 AndAlso quote.Matches(field).Count Mod 2 = 1 Then
                        field &= vbCrLf
                    ElseIf quote.Matches(field).Count Mod 2 = 1 Then
                        field &= vbTab
                    Else
                        ' The outer quotes are stripped, then doubled quotes are made single.
                        field = Text.RegularExpressions.Regex.Replace(field, "^""(.+)""$", "$1", Text.RegularExpressions.RegexOptions.Singleline)
                        field = Text.RegularExpressions.Regex.Replace(field, """""", """")
                        addString(field)
                        field = Nothing
                    End If
                Next
                linesDone += 1
                ' Progress is spread evenly over sheets: with 2 sheets, halfway through the second
                ' gives (0.5/2 + 1/2) × 100 = 75. A file with no lines never reaches this, so
                ' there is no division by zero.
                worker.ReportProgress(CInt((linesDone / lines.Length / sheetFiles.Count + sheetsDone / sheetFiles.Count) * 100))
            Next
            sheetsDone += 1
        Next
    End Sub
    Private Sub saveAsText(ByVal sheetFiles As Hashtable)
        ' Alerts are off so SaveAs replaces, without asking, the empty file that GetTempFileName
        ' has already created.
        xb.Application.DisplayAlerts = False
        For Each sh As Excel.Worksheet In xb.Worksheets
            Dim fileName As String = IO.Path.GetTempFileName()
            sheetFiles(sh.Name) = fileName
            sh.SaveAs(fileName, Excel.XlFileFormat.xlUnicodeText)
        Next
    End Sub

    Private Sub ExtractByFind(ByVal sheet As Excel.Worksheet)
        Dim cells As Object = sheet.Cells
        ' Find with "*" reaches the first non-empty cell, or Nothing on an empty sheet. FindNext
        ' wraps around, so the loop ends when it returns to that first address.
        Dim rng As Excel.Range = cells.Find("*")
        If rng Is Nothing Then Exit Sub
        Dim firstAddress As String = rng.Address

        Do
            addString(rng.Text)
            rng = cells.FindNext(rng)
        Loop While Not rng.Address = firstAddress
    End Sub

End Class
