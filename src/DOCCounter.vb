Imports Word = Microsoft.Office.Interop.Word
Imports Excel = Microsoft.Office.Interop.Excel
Imports Office = Microsoft.Office.Core

''' <summary>
''' Counts a Word document: body text through Word's statistics, then floating shapes, embedded Word
''' and Excel objects, and text effects on inline pictures.
''' </summary>
Public Class DOCCounter
    Inherits Counter

    Private wa As Word.Application
    Private wd As Word.Document
    Private wdSaved As Boolean

    Public Sub New(ByVal fileName As String)
        ' On Windows, a file type with no shell verbs is rejected before Word is started. Other
        ' platforms have no shell verbs for any file.
        Dim startInfo As New System.Diagnostics.ProcessStartInfo(fileName)
        If startInfo.Verbs.Length = 0 AndAlso Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Throw New Exception
        End If
        wa = New Word.Application()
        Try
            wd = wa.Documents.Open(fileName, False)
        Catch
            ' The Word started for a file that can't be opened is quit here.
            wa.Quit()
            If Runtime.InteropServices.Marshal.IsComObject(wa) Then Runtime.InteropServices.Marshal.ReleaseComObject(wa)
            Throw
        End Try
        ' The Saved state is read before any work so it can be put back in the Finally block.
        wdSaved = wd.Saved
    End Sub

    ''' <summary>
    ''' Wraps a document that is already open, such as an embedded object. wa stays Nothing, so Word
    ''' is not quit afterwards.
    ''' </summary>
    Public Sub New(ByVal senderWd As Word.Document)
        wd = senderWd
        wdSaved = senderWd.Saved
    End Sub

    Public Overrides Sub ExtractText()
        countByWordStat(wd)
        If My.Settings.TextLog = True Then sw.WriteLine(wd.Range.Text)
        worker.ReportProgress(50)
        Try
            For Each sh As Word.Shape In wd.Shapes
                ExtractFrom(sh)
            Next
            For Each ish As Word.InlineShape In wd.InlineShapes
                If ish.Type = Word.WdInlineShapeType.wdInlineShapeEmbeddedOLEObject Then
                    ExtractFrom(ish.OLEFormat)
                ElseIf ish.Type = Word.WdInlineShapeType.wdInlineShapePicture Then
                    ' Reading TextEffect on a picture without one throws. The probe skips that
                    ' picture instead of ending the whole loop.
                    Try
                        Dim effectText As String = ish.TextEffect.Text
                    Catch ex As Exception
                        Continue For
                    End Try
                    addString(ish.TextEffect.Text)
                End If
            Next
        Catch ex As OperationCanceledException
            Throw
        Finally
            ' A document opened here from its file is always closed, and its Word quit. A wrapped
            ' document is closed and released only if it was unmodified on entry; one with pending
            ' edits is left open.
            If wdSaved OrElse wa IsNot Nothing Then
                wd.Select()
                ' Restoring the flag lets the close discard whatever the extraction touched.
                wd.Saved = wdSaved
                wd.Close(Word.WdSaveOptions.wdDoNotSaveChanges)
                If Runtime.InteropServices.Marshal.IsComObject(wd) Then Runtime.InteropServices.Marshal.ReleaseComObject(wd)
                ' wa is set only by the file-name constructor.
                If Not wa Is Nothing Then
                    wa.Quit()
                    If Runtime.InteropServices.Marshal.IsComObject(wa) Then Runtime.InteropServices.Marshal.ReleaseComObject(wa)
                End If
            End If
        End Try
    End Sub

    Protected Sub ExtractFrom(ByVal ole As Word.OLEFormat)
        ' Embedded Word documents and pictures are counted by a nested DOCCounter.
        If ole.ClassType = "Word.Picture.8" Or ole.ClassType = "Word.Document.8" Or ole.ClassType = "Word.Document.12" Then
            Dim oleDoc As Word.Document = ole.Object
            Dim docc As New DOCCounter(oleDoc)
            docc.ExtractText()
        ElseIf ole.ClassType = "Excel.Sheet.8" Or ole.ClassType = "Excel.Sheet.12" Then
            ole.DoVerb(Word.WdOLEVerb.wdOLEVerbDiscardUndoState)
            Dim oleXls As Excel.Workbook = ole.Object
            Dim xlsc As New XLSCounter(oleXls)
            ' Embedded workbooks are read cell by cell by search, not through temporary text
            ' files.
            xlsc.ExtractTextFromOLEExcelSheet()
            oleXls.Close()
        End If
    End Sub

    Protected Sub ExtractFrom(ByVal shape As Word.Shape)
        ' Groups and canvases are walked recursively down to their leaf shapes. A canvas gives its
        ' shapes as CanvasItems; GroupItems is for groups only.
        If shape.Type = Office.MsoShapeType.msoGroup Or shape.Type = Office.MsoShapeType.msoCanvas Then
            For Each sh As Word.Shape In If(shape.Type = Office.MsoShapeType.msoCanvas, shape.CanvasItems, shape.GroupItems)
                ExtractFrom(sh)
            Next
        ElseIf shape.Type = Office.MsoShapeType.msoTextEffect Then
            addString(shape.TextEffect.Text)
        ElseIf shape.Type = Office.MsoShapeType.msoEmbeddedOLEObject Then
            ExtractFrom(shape.OLEFormat)
        Else
            If shape.TextFrame.HasText Then addString(shape.TextFrame.TextRange.Text)
        End If
    End Sub

End Class
