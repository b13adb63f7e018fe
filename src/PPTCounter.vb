' Collects the text of a PowerPoint presentation for Counter: slide notes, every shape on each
' slide, and text inside embedded Word documents and Excel sheets. The constructor opens the file
' and remembers whether it was saved. ExtractText walks the slides, reports progress and closes
' the presentation afterwards. The ExtractFrom overloads recurse through groups, tables and OLE
' objects, handing each string to addString.
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Office = Microsoft.Office.Core
Imports Word = Microsoft.Office.Interop.Word
Imports Excel = Microsoft.Office.Interop.Excel
Public Class PPTCounter
    Inherits Counter
    Private pp As PowerPoint.Presentation
    Private ppSaved As Boolean
    Public Sub New(ByVal fileName As String)
        Me.pp = GetObject(fileName, Nothing)
        ' Recorded so that ExtractText closes the presentation only if it had no unsaved changes
        ' when it was opened.
        ppSaved = pp.Saved
    End Sub
    Public Overrides Sub ExtractText()
        Dim slideNum As Integer
        Try
            For Each slide As PowerPoint.Slide In pp.Slides
                ' Notes text is read from the second placeholder, so notes pages with a single
                ' placeholder add nothing.
                If slide.NotesPage.Shapes.Placeholders.Count > 1 Then
                    addString(slide.NotesPage.Shapes.Placeholders.Item(2).TextFrame.TextRange.Text)
                End If
                For Each ps As PowerPoint.Shape In slide.Shapes
                    ExtractFrom(ps)
                Next
                slideNum += 1
                ' Percent of slides finished, e.g. after 3 of 12 slides this reports 25.
                worker.ReportProgress(slideNum / pp.Slides.Count * 100)
            Next
        Catch ex As OperationCanceledException
            Throw
        Catch e As System.Runtime.InteropServices.COMException
            ' slideNum counts finished slides, so the failing slide is slideNum + 1. The detailed
            ' text goes in Data("MoreMessage") and is reported before the exception is rethrown.
            Dim ae As New ApplicationException(slideNum + 1 & "番目のスライドの読み取り中にエラーが発生しました。")
            ae.Data("MoreMessage") = result.FileName & "の" & vbCrLf & slideNum + 1 & "番目のスライドの読み取り中にエラーが発生しました。" & vbCrLf & "該当するページを開いて全ての文字列部分が編集可能であるか御確認下さい。" & vbCrLf & "カウントを中断します。"
            worker.ReportProgress(0, ae)
            Throw ae
        Finally
            If ppSaved Then
                pp.Close()
            End If
            If System.Runtime.InteropServices.Marshal.IsComObject(pp) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pp)
        End Try
        
    End Sub


    Protected Sub ExtractFrom(ByVal shape As PowerPoint.Shape)
        If shape.Type = Office.MsoShapeType.msoGroup Then
            For Each gs As PowerPoint.Shape In shape.GroupItems
                ExtractFrom(gs)
            Next
        ElseIf shape.Type = Office.MsoShapeType.msoTextEffect Then
            addString(shape.TextEffect.Text)
        ElseIf shape.Type = Office.MsoShapeType.msoEmbeddedOLEObject Then
            ExtractFrom(shape.OLEFormat)
        ElseIf shape.HasTable = True Then
            Dim hash As New Hashtable

            For Each r As PowerPoint.Row In shape.Table.Rows
                For Each c As PowerPoint.Cell In r.Cells
                    Dim key As String
                    ' Cells at the same position share one key, so text reported by several cells
                    ' at one spot is added once; a missing key reads as Nothing and passes the Not
                    ' test.
                    key = CStr(c.Shape.Left) + "," + CStr(c.Shape.Top)
                    If Not hash(key) Then
                        addString(c.Shape.TextFrame.TextRange.Text)
                        hash(key) = True
                    End If

                Next
            Next
        ElseIf shape.HasTextFrame = True Then
            addString(shape.TextFrame.TextRange.Text)
        End If
    End Sub
    Protected Sub ExtractFrom(ByVal ole As PowerPoint.OLEFormat)
        ' Only these Word and Excel ProgIDs are read; any other embedded object adds no text.
        If ole.ProgID = "Word.Picture.8" _
         Or ole.ProgID = "Word.Document.8" _
         Or ole.ProgID = "Word.Document.12" Then
            Dim wd As Word.Document = ole.Object
            Dim dc As DOCCounter = New DOCCounter(wd)
            dc.ExtractText()
        ElseIf ole.ProgID = "Excel.Sheet.8" _
         Or ole.ProgID = "Excel.Sheet.12" Then
            Dim xlBook As Excel.Workbook = ole.Object
            Dim xc As New XLSCounter(xlBook)

            xc.ExtractTextFromOLEExcelSheet()
            xlBook.Close()
        End If
    End Sub
End Class
