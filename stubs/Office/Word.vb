' Stand-in for Microsoft Word's interop types: reads .docx/.docm packages itself (see Core.vb).
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Office.Core
Imports <xmlns:w="http://schemas.openxmlformats.org/wordprocessingml/2006/main">
Imports <xmlns:a="http://schemas.openxmlformats.org/drawingml/2006/main">
Imports <xmlns:mc="http://schemas.openxmlformats.org/markup-compatibility/2006">
Imports <xmlns:v="urn:schemas-microsoft-com:vml">
Imports <xmlns:o="urn:schemas-microsoft-com:office:office">
Imports <xmlns:r="http://schemas.openxmlformats.org/officeDocument/2006/relationships">

Namespace Microsoft.Office.Interop.Word
    Public Enum WdStatistic
        wdStatisticWords = 0
        wdStatisticCharacters = 3
        wdStatisticCharactersWithSpaces = 5
        wdStatisticFarEastCharacters = 6
    End Enum

    Public Enum WdSaveOptions
        wdDoNotSaveChanges = 0
    End Enum

    Public Enum WdInlineShapeType
        wdInlineShapeEmbeddedOLEObject = 1
        wdInlineShapeLinkedOLEObject = 2
        wdInlineShapePicture = 3
        wdInlineShapeOLEControlObject = 5
        wdInlineShapeChart = 12
    End Enum

    Public Enum WdOLEVerb
        wdOLEVerbDiscardUndoState = -6
    End Enum

    Public Class Application
        Public ReadOnly Property Documents As New Documents

        ''' <summary>
        ''' Quit has an empty body here and ignores SaveChanges, whereas Word's Quit closes the
        ''' application after saving or discarding changes as SaveChanges asks.
        ''' </summary>
        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Documents
        ''' <summary>
        ''' ConfirmConversions is ignored and the file is always read straight from its package,
        ''' whereas Word uses the argument to decide whether to show its Convert File dialog.
        ''' </summary>
        Public Function Open(ByVal FileName As Object, Optional ByVal ConfirmConversions As Object = Nothing) As Document
            Return New Document(OpcPackage.Open(FileName))
        End Function
    End Class

    Public Class Document
        Friend ReadOnly Pkg As OpcPackage
        Friend ReadOnly Rels As New Dictionary(Of String, String)
        Private ReadOnly main As Range

        Public Property Saved As Boolean = True
        Public ReadOnly Property Shapes As New List(Of Shape)
        Public ReadOnly Property InlineShapes As New List(Of InlineShape)

        Public Sub New()
            main = New Range(Me, "")
        End Sub

        Friend Sub New(ByVal pkg As OpcPackage)
            Me.Pkg = pkg
            Dim rel As XElement = pkg.Xml("/_rels/.rels").Root.Elements().FirstOrDefault(Function(x) CStr(x.@Type) Like "*/officeDocument")
            If rel Is Nothing Then Throw New COMException("Not a Word document.")
            Dim part As String = "/" & rel.@Target.TrimStart("/"c)
            Dim body As XElement = pkg.Xml(part).Root.<w:body>.FirstOrDefault()
            If body Is Nothing Then Throw New COMException("Not a Word document.")
            Rels = pkg.Rels(part)
            ' Innermost first, so that each mc:AlternateContent is read through one branch only.
            For Each ac As XElement In body...<mc:AlternateContent>.Reverse().ToList()
                Dim pick As XElement = If(ac.<mc:Choice>.FirstOrDefault(AddressOf Understood), ac.<mc:Fallback>.FirstOrDefault())
                If pick Is Nothing Then ac.Remove() Else ac.ReplaceWith(pick.Nodes())
            Next
            main = New Range(Me, StoryText(body))
            For Each e As XElement In body.Descendants()
                If e.Ancestors(GetXmlNamespace(w) + "txbxContent").Any() Then Continue For
                Select Case e.Name.LocalName
                    Case "anchor"
                        Dim g As XElement = e.<a:graphic>.<a:graphicData>.Elements().FirstOrDefault()
                        If g IsNot Nothing Then Shapes.Add(New Shape(Me, g))
                    Case "inline"
                        InlineShapes.Add(New InlineShape(Me, e, Nothing))
                    Case "pict", "object"
                        ' VML: a shape positioned absolutely floats, any other stands inline.
                        If e.Name.Namespace <> GetXmlNamespace(w) Then Continue For
                        Dim vml As XElement = e.Elements().FirstOrDefault(AddressOf IsShape)
                        If vml Is Nothing Then
                        ElseIf CStr(vml.@style) Like "*position:absolute*" Then
                            Shapes.Add(New Shape(Me, vml))
                        Else
                            InlineShapes.Add(New InlineShape(Me, e, vml.<v:textpath>.FirstOrDefault()))
                        End If
                End Select
            Next
        End Sub

        ' The markup read from an mc:Choice: wpc, wp14, wpg, wps.
        Private Shared Function Understood(ByVal choice As XElement) As Boolean
            Return CStr(choice.@Requires).Split({" "c}, StringSplitOptions.RemoveEmptyEntries).All(
                Function(p) choice.GetNamespaceOfPrefix(p)?.NamespaceName Like "http://schemas.microsoft.com/office/word/2010/wordprocessing[CDGS]*")
        End Function

        Friend Shared Function IsShape(ByVal x As XElement) As Boolean
            Return " shape rect roundrect oval line polyline arc curve image group wsp grpSp wgp pic graphicFrame ".Contains(" " & x.Name.LocalName & " ")
        End Function

        ' A story's text: paragraphs ended by CR, text boxes left out.
        Friend Shared Function StoryText(ByVal e As XElement) As String
            Dim ns As XNamespace = GetXmlNamespace(w), sb As New StringBuilder
            For Each n As XElement In e.Elements()
                If n.Name = ns + "txbxContent" Then Continue For
                If n.Parent.Name = ns + "r" AndAlso n.Name.Namespace = ns Then
                    Select Case n.Name.LocalName
                        Case "t"
                            sb.Append(n.Value)
                        Case "tab"
                            sb.Append(vbTab)
                        Case "br", "cr"
                            sb.Append(If(n.@w:type = "page", vbFormFeed, vbVerticalTab))
                    End Select
                End If
                sb.Append(StoryText(n))
                If n.Name = ns + "p" Then sb.Append(vbCr)
            Next
            Return sb.ToString()
        End Function

        Public Function Range() As Range
            Return main
        End Function

        ''' <summary>
        ''' Select has an empty body in this stub, whereas Word moves the selection to the document.
        ''' </summary>
        Public Sub [Select]()
        End Sub

        ''' <summary>
        ''' Close does nothing here and ignores SaveChanges, unlike Word, which closes the document
        ''' and saves or discards changes as asked.
        ''' </summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub

        ''' <summary>
        ''' IncludeFootnotesAndEndnotes is ignored and only the main story's text is counted,
        ''' whereas Word adds footnotes and endnotes when it is True. Any statistic other than the
        ''' four counted here throws, where Word also gives lines, paragraphs and pages.
        ''' </summary>
        Public Function ComputeStatistics(ByVal Statistic As WdStatistic, Optional ByVal IncludeFootnotesAndEndnotes As Object = Nothing) As Integer
            Dim s As String = main.Text, i, c, words, farEast, chars, spaces As Integer
            Dim inWord As Boolean
            While i < s.Length
                c = AscW(s(i))
                If Char.IsSurrogatePair(s, i) Then
                    c = Char.ConvertToUtf32(s, i)
                    i += 1
                End If
                i += 1
                Select Case c
                    Case 10 To 13
                        inWord = False
                    Case 9, 32, &H3000
                        inWord = False
                        spaces += 1
                    Case &H1100 To &H11FF, &H2E80 To &H9FFF, &HAC00 To &HD7FF, &HF900 To &HFAFF, &HFE30 To &HFE4F, &HFF01 To &HFFEE, &H20000 To &H3FFFF
                        inWord = False
                        farEast += 1
                        words += 1
                        chars += 1
                    Case Else
                        chars += 1
                        If Not inWord Then
                            words += 1
                            inWord = True
                        End If
                End Select
            End While
            Select Case Statistic
                Case WdStatistic.wdStatisticWords
                    Return words
                Case WdStatistic.wdStatisticCharacters
                    Return chars
                Case WdStatistic.wdStatisticCharactersWithSpaces
                    Return chars + spaces
                Case WdStatistic.wdStatisticFarEastCharacters
                    Return farEast
            End Select
            Throw New COMException("Statistic not available.")
        End Function
    End Class

    Public Class Range
        Private ReadOnly doc As Document
        Private value As String

        Friend Sub New(ByVal doc As Document, ByVal text As String)
            Me.doc = doc
            value = text
        End Sub

        Public Property Text As String
            Get
                Return value
            End Get
            Set(ByVal text As String)
                ' Setting Text only replaces this stored string, and the document's content stays
                ' as read, unlike Word, which rewrites the range in the document. A range without
                ' a document, such as a text frame's, does not even clear Saved.
                value = text
                If doc IsNot Nothing Then doc.Saved = False
            End Set
        End Property
    End Class

    ' A floating shape: the graphic of a wp:anchor, or a VML shape.
    Public Class Shape
        Private ReadOnly doc As Document, el, box As XElement

        Friend Sub New(ByVal doc As Document, ByVal el As XElement)
            Me.doc = doc
            Me.el = el
            box = el.Elements().Elements(GetXmlNamespace(w) + "txbxContent").FirstOrDefault()
        End Sub

        Public ReadOnly Property Type As MsoShapeType
            Get
                Select Case el.Name.LocalName
                    Case "wgp", "grpSp", "group"
                        Return MsoShapeType.msoGroup
                    Case "wpc"
                        Return MsoShapeType.msoCanvas
                    Case "chart"
                        Return MsoShapeType.msoChart
                    Case "pic", "image"
                        Return MsoShapeType.msoPicture
                End Select
                If el.<v:textpath>.Any() Then Return MsoShapeType.msoTextEffect
                If el.Parent.<o:OLEObject>.Any() Then Return MsoShapeType.msoEmbeddedOLEObject
                If box IsNot Nothing Then Return MsoShapeType.msoTextBox
                If el.<v:imagedata>.Any() Then Return MsoShapeType.msoPicture
                Return MsoShapeType.msoAutoShape
            End Get
        End Property

        ' Inner groups are flattened. A canvas is no group: its shapes are its CanvasItems.
        Public ReadOnly Property GroupItems As IEnumerable(Of Shape)
            Get
                If Type <> MsoShapeType.msoGroup Then Throw New COMException("Not a group.")
                Dim items As New List(Of Shape)
                For Each x As XElement In el.Elements().Where(AddressOf Document.IsShape)
                    Dim s As New Shape(doc, x)
                    If s.Type = MsoShapeType.msoGroup Then items.AddRange(s.GroupItems) Else items.Add(s)
                Next
                Return items
            End Get
        End Property

        ' A canvas's own shapes; a group among them stays one shape.
        Public ReadOnly Property CanvasItems As IEnumerable(Of Shape)
            Get
                If Type <> MsoShapeType.msoCanvas Then Throw New COMException("Not a canvas.")
                Return el.Elements().Where(AddressOf Document.IsShape).Select(Function(x) New Shape(doc, x)).ToList()
            End Get
        End Property

        Public ReadOnly Property TextEffect As TextEffectFormat
            Get
                Return New TextEffectFormat(el.<v:textpath>.FirstOrDefault())
            End Get
        End Property

        Public ReadOnly Property OLEFormat As OLEFormat
            Get
                Return New OLEFormat(doc, el.Parent.<o:OLEObject>.FirstOrDefault())
            End Get
        End Property

        Public ReadOnly Property TextFrame As TextFrame
            Get
                Return New TextFrame(box)
            End Get
        End Property
    End Class

    ' A wp:inline graphic, or a VML picture or object (path: the v:textpath of its shape).
    Public Class InlineShape
        Private ReadOnly doc As Document, el, path As XElement

        Friend Sub New(ByVal doc As Document, ByVal el As XElement, ByVal path As XElement)
            Me.doc = doc
            Me.el = el
            Me.path = path
        End Sub

        Public ReadOnly Property Type As WdInlineShapeType
            Get
                Dim ole As XElement = el.<o:OLEObject>.FirstOrDefault()
                If ole IsNot Nothing Then
                    Return If(ole.@Type = "Link", WdInlineShapeType.wdInlineShapeLinkedOLEObject, WdInlineShapeType.wdInlineShapeEmbeddedOLEObject)
                End If
                If el.Name.LocalName = "object" Then Return WdInlineShapeType.wdInlineShapeOLEControlObject
                If CStr(el.<a:graphic>.<a:graphicData>.@uri) Like "*/chart" Then Return WdInlineShapeType.wdInlineShapeChart
                Return WdInlineShapeType.wdInlineShapePicture
            End Get
        End Property

        Public ReadOnly Property OLEFormat As OLEFormat
            Get
                Return New OLEFormat(doc, el.<o:OLEObject>.FirstOrDefault())
            End Get
        End Property

        Public ReadOnly Property TextEffect As TextEffectFormat
            Get
                Return New TextEffectFormat(path)
            End Get
        End Property
    End Class

    Public Class TextEffectFormat
        Private ReadOnly path As XElement

        Friend Sub New(ByVal path As XElement)
            Me.path = path
        End Sub

        Public ReadOnly Property Text As String
            Get
                If path Is Nothing Then Throw New COMException("This shape has no text effect.")
                Return path.@<string>
            End Get
        End Property
    End Class

    Public Class TextFrame
        Private ReadOnly box As XElement

        Friend Sub New(ByVal box As XElement)
            Me.box = box
        End Sub

        Public ReadOnly Property HasText As Boolean
            Get
                Return box IsNot Nothing AndAlso Document.StoryText(box).Trim(ChrW(13)) <> ""
            End Get
        End Property

        Public ReadOnly Property TextRange As Range
            Get
                If box Is Nothing Then Throw New COMException("This shape has no text frame.")
                Return New Range(Nothing, Document.StoryText(box))
            End Get
        End Property
    End Class

    Public Class OLEFormat
        Private ReadOnly doc As Document, ole As XElement

        Friend Sub New(ByVal doc As Document, ByVal ole As XElement)
            If ole Is Nothing Then Throw New COMException("This shape is not an OLE object.")
            Me.doc = doc
            Me.ole = ole
        End Sub

        Public ReadOnly Property ClassType As String
            Get
                Return ole.@ProgID
            End Get
        End Property

        Public ReadOnly Property [Object] As Object
            Get
                Dim part As String = Nothing
                doc.Rels.TryGetValue(If(ole.@r:id, ""), part)
                Return doc.Pkg.Embedded(If(part, ""), ClassType)
            End Get
        End Property

        ''' <summary>
        ''' DoVerb has an empty body and ignores VerbIndex, whereas Word has the OLE object carry
        ''' out the verb.
        ''' </summary>
        Public Sub DoVerb(Optional ByVal VerbIndex As Object = Nothing)
        End Sub
    End Class
End Namespace
