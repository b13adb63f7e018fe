' Stand-in for Microsoft PowerPoint: reads a .pptx package for the members the presentation counter calls.
Imports System.Collections
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports <xmlns:p="http://schemas.openxmlformats.org/presentationml/2006/main">
Imports <xmlns:a="http://schemas.openxmlformats.org/drawingml/2006/main">
Imports <xmlns:r="http://schemas.openxmlformats.org/officeDocument/2006/relationships">

Namespace Microsoft.Office.Interop.PowerPoint
    ''' <summary>A 1-based collection, as PowerPoint's collections are.</summary>
    Public Class Items(Of T)
        Implements IEnumerable
        Friend ReadOnly List As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As T
            Get
                Return List(index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Presentation
        Public ReadOnly Property Slides As New Items(Of Slide)
        Public ReadOnly Property Saved As Boolean = True

        ''' <summary>Slides in the order of p:sldIdLst; each slide part is read only when it is used.</summary>
        Friend Sub New(ByVal pkg As OpcPackage)
            Dim main As String = If(pkg.Rels("/", "officeDocument").Values.FirstOrDefault(), "")
            Dim rels As Dictionary(Of String, String) = pkg.Rels(main)
            For Each id As XElement In pkg.Xml(main).Root.<p:sldIdLst>.<p:sldId>
                Dim part As String = Nothing
                rels.TryGetValue(id.@r:id, part)
                Slides.List.Add(New Slide(pkg, If(part, "")))
            Next
        End Sub

        ''' <summary>
        ''' Close does nothing in this stub. PowerPoint's Presentation.Close closes the
        ''' presentation.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    ''' <summary>A slide, or a notes page (part Nothing: the slide has no notes part).</summary>
    Public Class Slide
        Private ReadOnly pkg As OpcPackage, part As String
        Private tree As XElement

        Friend Sub New(ByVal pkg As OpcPackage, ByVal part As String)
            Me.pkg = pkg
            Me.part = part
        End Sub

        Private Function Load() As XElement
            If tree Is Nothing Then
                tree = If(part Is Nothing, New XElement("none"), pkg.Xml(part).Root.<p:cSld>.<p:spTree>.FirstOrDefault())
                If tree Is Nothing Then Throw New COMException("The slide part " & part & " has no shape tree.")
            End If
            Return tree
        End Function

        Public ReadOnly Property Shapes As Shapes
            Get
                Return Shape.Kids(pkg, part, Load())
            End Get
        End Property

        Public ReadOnly Property NotesPage As Slide
            Get
                Load()
                ' PowerPoint's NotesPage returns a SlideRange, but this stub returns a single
                ' Slide. A slide with no notes part gives a page with no shapes.
                Return New Slide(pkg, pkg.Rels(part, "notesSlide").Values.FirstOrDefault())
            End Get
        End Property
    End Class

    Public Class Shapes
        Inherits Items(Of Shape)

        Public ReadOnly Property Placeholders As Items(Of Shape)
            Get
                Dim result As New Items(Of Shape)
                result.List.AddRange(List.Where(Function(s) s.El.Elements().First().<p:nvPr>.<p:ph>.Any()))
                Return result
            End Get
        End Property
    End Class

    ''' <summary>A shape of a p:spTree or p:grpSp, or the text of a table cell (a:tc).</summary>
    Public Class Shape
        Friend ReadOnly Pkg As OpcPackage, Part As String, El As XElement
        Public Property Left As Single
        Public Property Top As Single

        Friend Sub New(ByVal pkg As OpcPackage, ByVal part As String, ByVal el As XElement)
            Me.Pkg = pkg
            Me.Part = part
            Me.El = el
            ' Only an offset written in the shape's own XML is read. A placeholder that takes its
            ' place from its layout gets 0 here, while PowerPoint reports the inherited position.
            ' A shape inside a group keeps its raw child offset here, while PowerPoint gives slide
            ' coordinates.
            Dim off As XElement = el...<a:off>.FirstOrDefault()
            If off IsNot Nothing Then
                Left = CSng(CLng(off.@x) / 12700)
                Top = CSng(CLng(off.@y) / 12700)
            End If
        End Sub

        ''' <summary>The shapes among the children of a tree; of mc:AlternateContent, the first Choice.</summary>
        Friend Shared Function Kids(ByVal pkg As OpcPackage, ByVal part As String, ByVal parent As XElement) As Shapes
            Dim result As New Shapes
            For Each e As XElement In parent.Elements().SelectMany(Function(x) If(x.Name.LocalName = "AlternateContent", x.Elements().First().Elements(), {x}))
                If {"sp", "grpSp", "graphicFrame", "pic", "cxnSp"}.Contains(e.Name.LocalName) Then result.List.Add(New Shape(pkg, part, e))
            Next
            Return result
        End Function

        Friend Shared Function IsOn(ByVal value As String) As Boolean
            Return value = "1" OrElse value = "true"
        End Function

        ''' <summary>WordArt: a text body converted from WordArt or bent by a preset text warp.</summary>
        Public ReadOnly Property Type As MsoShapeType
            Get
                ' PowerPoint reports placeholders as msoPlaceholder, but this stub never does. A
                ' placeholder instead gets the type of its element or text body.
                Select Case El.Name.LocalName
                    Case "grpSp"
                        Return MsoShapeType.msoGroup
                    Case "pic"
                        Return MsoShapeType.msoPicture
                    Case "graphicFrame"
                        If HasTable Then Return MsoShapeType.msoTable
                        Return If(El.<a:graphic>...<p:oleObj>.Any(), MsoShapeType.msoEmbeddedOLEObject, MsoShapeType.msoChart)
                End Select
                Dim warp As String = El.<p:txBody>.<a:bodyPr>.<a:prstTxWarp>.@prst
                If IsOn(El.<p:txBody>.<a:bodyPr>.@fromWordArt) OrElse (warp IsNot Nothing AndAlso warp <> "textNoShape") Then Return MsoShapeType.msoTextEffect
                Return If(IsOn(El.<p:nvSpPr>.<p:cNvSpPr>.@txBox), MsoShapeType.msoTextBox, MsoShapeType.msoAutoShape)
            End Get
        End Property

        Public ReadOnly Property GroupItems As Shapes
            Get
                Return Kids(Pkg, Part, El)
            End Get
        End Property

        Public ReadOnly Property HasTextFrame As Boolean
            Get
                Return El.Name.LocalName = "sp"
            End Get
        End Property

        Public ReadOnly Property TextFrame As TextFrame
            Get
                ' Every shape gets a TextFrame here, with empty text when it has no text body.
                ' PowerPoint raises an error for a shape that has no text frame.
                Return New TextFrame(Text())
            End Get
        End Property

        Public ReadOnly Property TextEffect As TextRange
            Get
                Return New TextRange(Text())
            End Get
        End Property

        Public ReadOnly Property HasTable As Boolean
            Get
                Return El.<a:graphic>.<a:graphicData>.<a:tbl>.Any()
            End Get
        End Property

        Public ReadOnly Property Table As Table
            Get
                Return New Table(Me, El.<a:graphic>.<a:graphicData>.<a:tbl>.First())
            End Get
        End Property

        Public ReadOnly Property OLEFormat As OLEFormat
            Get
                Return New OLEFormat(Me, El.<a:graphic>...<p:oleObj>.First())
            End Get
        End Property

        ''' <summary>The paragraphs of the text body joined by CR; a line break is a vertical tab.</summary>
        Private Function Text() As String
            Dim body As IEnumerable(Of XElement) = El.Elements().Where(Function(x) x.Name.LocalName = "txBody")
            Return String.Join(vbCr, body.<a:p>.Select(Function(para) String.Concat(para.Elements().Select(
                Function(x) If(x.Name.LocalName = "br", vbVerticalTab, x.<a:t>.Value)))))
        End Function
    End Class

    Public Class TextFrame
        Public ReadOnly Property TextRange As TextRange

        Friend Sub New(ByVal text As String)
            TextRange = New TextRange(text)
        End Sub
    End Class

    Public Class TextRange
        Public ReadOnly Property Text As String

        Friend Sub New(ByVal text As String)
            Me.Text = text
        End Sub
    End Class

    ''' <summary>Cells placed by a:gridCol widths and a:tr heights; a merged area's cells share its first cell's place and text.</summary>
    Public Class Table
        Public ReadOnly Property Rows As New Items(Of Row)

        Friend Sub New(ByVal frame As Shape, ByVal tbl As XElement)
            Dim widths As Long() = tbl.<a:tblGrid>.<a:gridCol>.Select(Function(g) CLng(g.@w)).ToArray()
            Dim trs As XElement() = tbl.<a:tr>.ToArray()
            Dim oRow(trs.Length, widths.Length), oCol(trs.Length, widths.Length) As Integer
            For ri As Integer = 0 To trs.Length - 1
                Dim row As New Row
                Dim ci As Integer = 0
                For Each tc As XElement In trs(ri).<a:tc>
                    oRow(ri, ci) = ri
                    oCol(ri, ci) = ci
                    If Shape.IsOn(tc.@hMerge) Then
                        oRow(ri, ci) = oRow(ri, ci - 1)
                        oCol(ri, ci) = oCol(ri, ci - 1)
                    ElseIf Shape.IsOn(tc.@vMerge) Then
                        oRow(ri, ci) = oRow(ri - 1, ci)
                        oCol(ri, ci) = oCol(ri - 1, ci)
                    End If
                    ' A merged area's cells hold its first cell's text, as in PowerPoint.
                    Dim s As New Shape(frame.Pkg, frame.Part, trs(oRow(ri, ci)).<a:tc>(oCol(ri, ci)))
                    s.Left = frame.Left + CSng(widths.Take(oCol(ri, ci)).Sum() / 12700)
                    s.Top = frame.Top + CSng(trs.Take(oRow(ri, ci)).Sum(Function(t) CLng(t.@h)) / 12700)
                    row.Cells.List.Add(New Cell(s))
                    ci += 1
                Next
                Rows.List.Add(row)
            Next
        End Sub
    End Class

    Public Class Row
        Public ReadOnly Property Cells As New Items(Of Cell)
    End Class

    Public Class Cell
        Public ReadOnly Property Shape As Shape

        Friend Sub New(ByVal s As Shape)
            Shape = s
        End Sub
    End Class

    Public Class OLEFormat
        Private ReadOnly frame As Shape, obj As XElement

        Friend Sub New(ByVal frame As Shape, ByVal obj As XElement)
            Me.frame = frame
            Me.obj = obj
        End Sub

        Public ReadOnly Property ProgID As String
            Get
                Return obj.@progId
            End Get
        End Property

        ''' <summary>The embedded package (p:oleObj r:id) opened as a Word document or an Excel workbook.</summary>
        Public ReadOnly Property [Object] As Object
            Get
                Dim target As String = Nothing
                If Not frame.Pkg.Rels(frame.Part).TryGetValue(If(obj.@r:id, ""), target) Then Throw New COMException("The embedded object has no part.")
                Return frame.Pkg.Embedded(target, ProgID)
            End Get
        End Property
    End Class
End Namespace
