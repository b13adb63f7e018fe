' Stand-in for Microsoft Excel (see Core.vb): sheets, cells, drawings and charts read from the workbook package.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Core
Imports <xmlns:x="http://schemas.openxmlformats.org/spreadsheetml/2006/main">
Imports <xmlns:r="http://schemas.openxmlformats.org/officeDocument/2006/relationships">
Imports <xmlns:xdr="http://schemas.openxmlformats.org/drawingml/2006/spreadsheetDrawing">
Imports <xmlns:a="http://schemas.openxmlformats.org/drawingml/2006/main">
Imports <xmlns:c="http://schemas.openxmlformats.org/drawingml/2006/chart">
Imports <xmlns:mc="http://schemas.openxmlformats.org/markup-compatibility/2006">

Namespace Microsoft.Office.Interop.Excel
    Public Enum XlFileFormat
        xlUnicodeText = 42
    End Enum

    Public Enum XlAxisGroup
        xlPrimary = 1
    End Enum

    Public Class Application
        Public Property DisplayAlerts As Boolean = True
    End Class

    Public Class Workbook
        Private ReadOnly pkg As OpcPackage
        Private ReadOnly sheets As New List(Of Worksheet)
        Private ReadOnly chartSheets As New List(Of KeyValuePair(Of String, XDocument))
        Public ReadOnly Property Application As New Application

        Friend Sub New(ByVal pkg As OpcPackage)
            Me.pkg = pkg
            Dim types As List(Of XElement) = pkg.Xml("/[Content_Types].xml").Root.Elements().ToList()
            Dim main As String = types.First(Function(e) CStr(e.@ContentType) Like "*sheet*.main+xml").@PartName
            Dim rels As Dictionary(Of String, String) = pkg.Rels(main)
            Dim strings As New List(Of String)
            Dim sst As XElement = types.FirstOrDefault(Function(e) CStr(e.@ContentType) Like "*.sharedStrings+xml")
            If sst IsNot Nothing Then strings = pkg.Xml(sst.@PartName).Root.<x:si>.Select(AddressOf XlText.Runs).ToList()
            For Each s As XElement In pkg.Xml(main).Root.<x:sheets>.<x:sheet>
                Dim part As String = rels(s.@r:id)
                Dim doc As XDocument = pkg.Xml(part)
                If doc.Root.Name = GetXmlNamespace(x) + "worksheet" Then
                    sheets.Add(New Worksheet(pkg, part, doc, s.@name, strings))
                ElseIf doc.Root.Name = GetXmlNamespace(x) + "chartsheet" Then
                    chartSheets.Add(New KeyValuePair(Of String, XDocument)(part, doc))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Worksheets is a zero-based List of worksheets here, while Excel's Worksheets collection
        ''' is indexed from 1. An index that names a sheet in Excel picks the next sheet in this
        ''' stub.
        ''' </summary>
        Public ReadOnly Property Worksheets As List(Of Worksheet)
            Get
                Return sheets
            End Get
        End Property

        Public ReadOnly Property Charts As List(Of Chart)
            Get
                Return chartSheets.SelectMany(Function(p) Shape.Drawing(pkg, p.Key, p.Value)).Where(Function(s) s.ChartPart IsNot Nothing).Select(Function(s) s.Chart).ToList()
            End Get
        End Property

        ''' <summary>
        ''' Close does nothing in this stub. Excel's Workbook.Close closes the workbook.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class Worksheet
        Private ReadOnly pkg As OpcPackage
        Private ReadOnly part As String
        Private ReadOnly doc As XDocument
        Friend ReadOnly ByKey As New Dictionary(Of Long, Range)
        Friend What As String = "*", Hits As List(Of Long)
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal pkg As OpcPackage, ByVal part As String, ByVal doc As XDocument, ByVal name As String, ByVal strings As List(Of String))
            Me.pkg = pkg
            Me.part = part
            Me.doc = doc
            Me.Name = name
            For Each c As XElement In doc.Root.<x:sheetData>.<x:row>.<x:c>
                Dim m As Match = Regex.Match(c.@r, "^([A-Z]+)(\d+)$")
                Dim col As Integer = 0
                For Each ch As Char In m.Groups(1).Value
                    col = col * 26 + AscW(ch) - 64
                Next
                Dim cell As New Range(Me, CInt(m.Groups(2).Value), col, CellText(c, strings))
                ByKey(cell.Key) = cell
            Next
        End Sub

        Private Shared Function CellText(ByVal c As XElement, ByVal strings As List(Of String)) As String
            Dim v As String = c.<x:v>.Value
            Select Case c.@t
                Case "s"
                    Return If(v Is Nothing, "", strings(CInt(v)))
                Case "inlineStr"
                    Return XlText.Runs(c.<x:is>.FirstOrDefault())
                Case "b"
                    Return If(v Is Nothing, "", If(v = "1", "TRUE", "FALSE"))
            End Select
            ' Numbers, dates and formula results give their stored value here, not the formatted
            ' text that Excel's Range.Text shows. A cell displayed as 12.50 in Excel reads 12.5 in
            ' this stub.
            Return XlText.Unescape(If(v, ""))
        End Function

        Public ReadOnly Property Shapes As List(Of Shape)
            Get
                Return Shape.Drawing(pkg, part, doc)
            End Get
        End Property

        ' Charts anchored on the sheet itself, not those inside groups.
        Public ReadOnly Property ChartObjects As List(Of ChartObject)
            Get
                ' ChartObjects is a zero-based List here, while Excel's ChartObjects collection is
                ' indexed from 1.
                Return Shapes.Where(Function(s) s.ChartPart IsNot Nothing).Select(Function(s) New ChartObject(s.Chart)).ToList()
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 0, 0, "")
            End Get
        End Property

        Public Sub SaveAs(ByVal Filename As String, ByVal FileFormat As XlFileFormat)
            ' Only xlUnicodeText is accepted, and any other format raises a COMException. Excel's
            ' SaveAs writes many other formats.
            If FileFormat <> XlFileFormat.xlUnicodeText Then Throw New COMException("Unsupported file format.")
            Dim sb As New Text.StringBuilder
            Dim all As ICollection(Of Range) = ByKey.Values
            If all.Count > 0 Then
                Dim c0 As Integer = all.Min(Function(c) c.Col), c1 As Integer = all.Max(Function(c) c.Col)
                For row As Integer = all.Min(Function(c) c.Row) To all.Max(Function(c) c.Row)
                    For col As Integer = c0 To c1
                        If col > c0 Then sb.Append(vbTab)
                        Dim cell As Range = Nothing
                        If Not ByKey.TryGetValue(New Range(Me, row, col, "").Key, cell) Then Continue For
                        Dim t As String = cell.Text
                        If t.IndexOfAny({ControlChars.Tab, ControlChars.Lf, ControlChars.Cr, """"c}) >= 0 Then
                            t = """" & t.Replace("""", """""").Replace(vbCrLf, vbLf) & """"
                        End If
                        sb.Append(t)
                    Next
                    sb.Append(vbCrLf)
                Next
            End If
            IO.File.WriteAllText(Filename, sb.ToString(), New Text.UnicodeEncoding(False, True))
        End Sub
    End Class

    ' A cell, or (Row 0) all the cells of a sheet, which Find and FindNext search by rows.
    Public Class Range
        Private ReadOnly sheet As Worksheet
        Friend ReadOnly Row As Integer, Col As Integer
        Public ReadOnly Property Text As String

        Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal col As Integer, ByVal text As String)
            Me.sheet = sheet
            Me.Row = row
            Me.Col = col
            Me.Text = text
        End Sub

        Friend ReadOnly Property Key As Long
            Get
                Return CLng(Row) * 20000 + Col
            End Get
        End Property

        Public ReadOnly Property Address As String
            Get
                If Row = 0 Then Return "$1:$1048576"
                Dim letters As String = ""
                Dim n As Integer = Col
                Do While n > 0
                    letters = ChrW(65 + (n - 1) Mod 26) & letters
                    n = (n - 1) \ 26
                Loop
                Return "$" & letters & "$" & Row
            End Get
        End Property

        ' The first match after A1 (so A1 itself comes last), wrapping round.
        Public Function Find(ByVal What As Object) As Range
            sheet.What = CStr(What)
            sheet.Hits = Nothing
            Return FindNext()
        End Function

        Public Function FindNext(Optional ByVal After As Range = Nothing) As Range
            If sheet.Hits Is Nothing Then sheet.Hits = sheet.ByKey.Values.Where(Function(c) c.Text <> "" AndAlso c.Text Like "*" & sheet.What & "*").Select(Function(c) c.Key).OrderBy(Function(k) k).ToList()
            If sheet.Hits.Count = 0 Then Return Nothing
            Dim i As Integer = sheet.Hits.BinarySearch(If(After, New Range(sheet, 1, 1, "")).Key)
            i = If(i >= 0, i + 1, Not i)
            Return sheet.ByKey(sheet.Hits(If(i < sheet.Hits.Count, i, 0)))
        End Function
    End Class

    Public Class Shape
        Private ReadOnly pkg As OpcPackage
        Private ReadOnly part As String
        Private ReadOnly el As XElement

        Private Sub New(ByVal pkg As OpcPackage, ByVal part As String, ByVal el As XElement)
            Me.pkg = pkg
            Me.part = part
            Me.el = el
        End Sub

        ' The shapes of the drawing of a sheet or chart sheet, in z-order.
        Friend Shared Function Drawing(ByVal pkg As OpcPackage, ByVal sheetPart As String, ByVal sheet As XDocument) As List(Of Shape)
            Dim id As String = sheet.Root.<x:drawing>.@r:id
            If id Is Nothing Then Return New List(Of Shape)
            Dim part As String = pkg.Rels(sheetPart)(id)
            Return pkg.Xml(part).Root.Elements().SelectMany(AddressOf Kids).Select(Function(e) New Shape(pkg, part, e)).ToList()
        End Function

        ' The shape elements in an anchor or a group; of mc:AlternateContent, the first choice.
        Private Shared Function Kids(ByVal parent As XElement) As IEnumerable(Of XElement)
            Return parent.Elements().SelectMany(Function(e) If(e.Name = GetXmlNamespace(mc) + "AlternateContent", e.Elements().First().Elements(), {e})) _
                .Where(Function(e) e.Name.Namespace = GetXmlNamespace(xdr) AndAlso {"sp", "grpSp", "pic", "graphicFrame", "cxnSp"}.Contains(e.Name.LocalName))
        End Function

        ' WordArt (msoTextEffect) is a shape whose text body carries a text warp (a:prstTxWarp).
        Public ReadOnly Property Type As MsoShapeType
            Get
                Select Case el.Name.LocalName
                    Case "grpSp"
                        Return MsoShapeType.msoGroup
                    Case "pic"
                        Return MsoShapeType.msoPicture
                    Case "graphicFrame"
                        Return MsoShapeType.msoChart
                    Case "sp"
                        If el.<xdr:txBody>.<a:bodyPr>.<a:prstTxWarp>.Any() Then Return MsoShapeType.msoTextEffect
                        If el.<xdr:nvSpPr>.<xdr:cNvSpPr>.@txBox = "1" Then Return MsoShapeType.msoTextBox
                End Select
                Return MsoShapeType.msoAutoShape
            End Get
        End Property

        ' The leaf shapes of a group: nested groups are flattened, as in Excel.
        Public ReadOnly Property GroupItems As List(Of Shape)
            Get
                If Type <> MsoShapeType.msoGroup Then Throw New COMException("The shape is not a group.")
                Dim items As New List(Of Shape)
                For Each e As XElement In Kids(el)
                    Dim s As New Shape(pkg, part, e)
                    If s.Type = MsoShapeType.msoGroup Then items.AddRange(s.GroupItems) Else items.Add(s)
                Next
                Return items
            End Get
        End Property

        ' The text body's paragraphs joined by LF, Nothing when the shape has none.
        Private ReadOnly Property Body As String
            Get
                Dim tx As XElement = el.<xdr:txBody>.FirstOrDefault()
                Return If(tx Is Nothing, Nothing, XlText.Paragraphs(tx))
            End Get
        End Property

        Public ReadOnly Property TextEffect As TextEffectFormat
            Get
                If Type <> MsoShapeType.msoTextEffect Then Throw New COMException("The shape is not WordArt.")
                Return New TextEffectFormat(Body)
            End Get
        End Property

        Public ReadOnly Property TextFrame As TextFrame
            Get
                Return New TextFrame(Body)
            End Get
        End Property

        Friend ReadOnly Property ChartPart As String
            Get
                Dim id As String = el.<a:graphic>.<a:graphicData>.<c:chart>.@r:id
                Return If(id Is Nothing, Nothing, pkg.Rels(part)(id))
            End Get
        End Property

        Friend ReadOnly Property Chart As Chart
            Get
                Return New Chart(pkg.Xml(ChartPart).Root.<c:chart>.First())
            End Get
        End Property
    End Class

    Public Class TextEffectFormat
        Public ReadOnly Property Text As String

        Friend Sub New(ByVal text As String)
            Me.Text = text
        End Sub
    End Class

    Public Class TextFrame
        Private ReadOnly body As String

        Friend Sub New(ByVal body As String)
            Me.body = body
        End Sub

        Public Function Characters(Optional ByVal Start As Integer = 1, Optional ByVal Length As Integer = Integer.MaxValue) As Characters
            If body Is Nothing Then Throw New COMException("The shape has no text frame.")
            Dim s As Integer = Math.Min(Math.Max(Start, 1) - 1, body.Length)
            Return New Characters(body.Substring(s, Math.Min(Length, body.Length - s)))
        End Function
    End Class

    Public Class Characters
        Public ReadOnly Property Text As String

        Friend Sub New(ByVal text As String)
            Me.Text = text
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Text.Length
            End Get
        End Property
    End Class

    Public Class ChartObject
        Public ReadOnly Property Chart As Chart

        Friend Sub New(ByVal chart As Chart)
            Me.Chart = chart
        End Sub
    End Class

    Public Class Chart
        Private ReadOnly el As XElement

        Friend Sub New(ByVal el As XElement)
            Me.el = el
        End Sub

        Public ReadOnly Property HasTitle As Boolean
            Get
                Return el.<c:title>.Any()
            End Get
        End Property

        Public ReadOnly Property ChartTitle As ChartTitle
            Get
                If Not HasTitle Then Throw New COMException("The chart has no title.")
                Return New ChartTitle(XlText.Title(el.<c:title>.First(), el))
            End Get
        End Property

        ' The primary axes (not deleted): those of the first chart group.
        Public Function Axes(Optional ByVal Type As Object = Nothing, Optional ByVal AxisGroup As XlAxisGroup = XlAxisGroup.xlPrimary) As List(Of Axis)
            ' Type and AxisGroup are ignored, and a List of the primary axes always comes back. In
            ' Excel, Axes called with a Type returns that single Axis.
            Dim plot As XElement = el.<c:plotArea>.First()
            Dim groups As List(Of XElement) = plot.Elements().Where(Function(e) e.Name.LocalName.EndsWith("Chart")).ToList()
            Dim ids As List(Of String) = groups.Take(1).SelectMany(Function(g) g.<c:axId>).Select(Function(a) a.@val).ToList()
            Return plot.Elements().Where(Function(e) e.Name.LocalName.EndsWith("Ax") AndAlso ids.Contains(e.<c:axId>.@val) AndAlso e.<c:delete>.@val <> "1") _
                .Select(Function(e) New Axis(e)).ToList()
        End Function
    End Class

    Public Class ChartTitle
        Public ReadOnly Property Text As String

        Friend Sub New(ByVal text As String)
            Me.Text = text
        End Sub
    End Class

    Public Class AxisTitle
        Inherits ChartTitle

        Friend Sub New(ByVal text As String)
            MyBase.New(text)
        End Sub
    End Class

    Public Class Axis
        Private ReadOnly el As XElement

        Friend Sub New(ByVal el As XElement)
            Me.el = el
        End Sub

        Public ReadOnly Property HasTitle As Boolean
            Get
                Return el.<c:title>.Any()
            End Get
        End Property

        Public ReadOnly Property AxisTitle As AxisTitle
            Get
                If Not HasTitle Then Throw New COMException("The axis has no title.")
                Return New AxisTitle(XlText.Title(el.<c:title>.First(), Nothing))
            End Get
        End Property
    End Class

    Friend Module XlText
        ' A string item (x:si, x:is) without its phonetic runs; _xHHHH_ escapes decoded.
        Public Function Runs(ByVal si As XElement) As String
            If si Is Nothing Then Return ""
            Return Unescape(String.Concat(si.<x:t>.Concat(si.<x:r>.<x:t>).Select(Function(t) t.Value)))
        End Function

        Public Function Unescape(ByVal s As String) As String
            Return Regex.Replace(s, "_x([0-9A-Fa-f]{4})_", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16)))
        End Function

        Public Function Paragraphs(ByVal body As XElement) As String
            Return String.Join(vbLf, body.<a:p>.Select(Function(p) String.Concat(p.Descendants().Where(Function(e) e.Name = GetXmlNamespace(a) + "t" OrElse e.Name = GetXmlNamespace(a) + "br") _
                .Select(Function(e) If(e.Name.LocalName = "br", vbLf, e.Value)))))
        End Function

        ' A title's rich or cell-linked text; an automatic chart title shows a lone series' name.
        Public Function Title(ByVal t As XElement, ByVal chart As XElement) As String
            Dim tx As XElement = t.<c:tx>.FirstOrDefault()
            If tx Is Nothing Then
                Dim series As List(Of XElement) = If(chart Is Nothing, New List(Of XElement), chart...<c:ser>.ToList())
                Return If(series.Count = 1, String.Concat(series(0).<c:tx>...<c:v>.Select(Function(v) v.Value)), "")
            End If
            If tx.<c:rich>.Any() Then Return Paragraphs(tx.<c:rich>.First())
            Return String.Concat(tx...<c:v>.Select(Function(v) v.Value))
        End Function
    End Module
End Namespace
