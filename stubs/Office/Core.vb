' Stand-in for Microsoft Office (Word, Excel, PowerPoint), which these machines lack. It reads the
' Office Open XML packages itself and holds only the members that JCount calls.
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Core
    Public Enum MsoShapeType
        msoAutoShape = 1
        msoChart = 3
        msoGroup = 6
        msoEmbeddedOLEObject = 7
        msoPicture = 13
        msoTextEffect = 15
        msoTextBox = 17
        msoTable = 19
        msoCanvas = 20
    End Enum

    ''' <summary>
    ''' An Office Open XML package, read whole into memory. A part that is missing or is not
    ''' well-formed XML raises a COMException, as Office does for a file it can't read.
    ''' </summary>
    Friend Class OpcPackage
        Private ReadOnly parts As New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal data As Byte())
            Try
                Using zip As New ZipArchive(New MemoryStream(data), ZipArchiveMode.Read)
                    For Each entry As ZipArchiveEntry In zip.Entries
                        Using s As Stream = entry.Open(), m As New MemoryStream
                            s.CopyTo(m)
                            parts("/" & entry.FullName.TrimStart("/"c)) = m.ToArray()
                        End Using
                    Next
                End Using
            Catch ex As InvalidDataException
                Throw New COMException("Not an Office Open XML package.", ex)
            End Try
        End Sub

        Public Shared Function Open(ByVal path As String) As OpcPackage
            Return New OpcPackage(File.ReadAllBytes(path))
        End Function

        Public Function Has(ByVal partName As String) As Boolean
            Return parts.ContainsKey(partName)
        End Function

        Public Function Bytes(ByVal partName As String) As Byte()
            If Not parts.ContainsKey(partName) Then Throw New COMException("Missing part " & partName)
            Return parts(partName)
        End Function

        Public Function Xml(ByVal partName As String) As XDocument
            Try
                Using m As New MemoryStream(Bytes(partName))
                    Return XDocument.Load(m, LoadOptions.PreserveWhitespace)
                End Using
            Catch ex As Xml.XmlException
                Throw New COMException("Malformed part " & partName, ex)
            End Try
        End Function

        ''' <summary>The relationships of a part, of the given type where one is given: id -> absolute part name (external targets left as they are).</summary>
        Public Function Rels(ByVal partName As String, Optional ByVal type As String = "") As Dictionary(Of String, String)
            Dim result As New Dictionary(Of String, String)
            Dim dir As String = partName.Substring(0, partName.LastIndexOf("/"c) + 1)
            Dim relsName As String = dir & "_rels/" & partName.Substring(dir.Length) & ".rels"
            If Not Has(relsName) Then Return result
            For Each r As XElement In Xml(relsName).Root.Elements().Where(Function(x) type = "" OrElse x.@Type.EndsWith("/" & type))
                Dim target As String = r.@Target
                If r.@TargetMode <> "External" Then target = Resolve(dir, target)
                result(r.@Id) = target
            Next
            Return result
        End Function

        ''' <summary>An embedded package opened by its ProgID as its application would: a Word document or an Excel workbook.</summary>
        Public Function Embedded(ByVal partName As String, ByVal progId As String) As Object
            Dim inner As New OpcPackage(Bytes(partName))
            If progId Like "Word.Document.*" Then Return New Microsoft.Office.Interop.Word.Document(inner)
            If progId Like "Excel.Sheet.*" Then Return New Microsoft.Office.Interop.Excel.Workbook(inner)
            Throw New COMException("No stand-in for " & progId & ".")
        End Function

        Private Shared Function Resolve(ByVal dir As String, ByVal target As String) As String
            Dim path As String = If(target.StartsWith("/"), target, dir & target)
            Dim stack As New List(Of String)
            For Each seg As String In path.Split("/"c)
                If seg = ".." Then
                    If stack.Count > 0 Then stack.RemoveAt(stack.Count - 1)
                ElseIf seg <> "" AndAlso seg <> "." Then
                    stack.Add(seg)
                End If
            Next
            Return "/" & String.Join("/", stack)
        End Function
    End Class
End Namespace

''' <summary>
''' Binds a file to its application as Windows does through COM: a workbook to Excel, a
''' presentation to PowerPoint. Being a global module, it is found before Interaction.GetObject.
''' </summary>
Public Module OfficeBinding
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        Select Case IO.Path.GetExtension(PathName).ToLowerInvariant()
            Case ".xls", ".xlsx", ".xlsm"
                Return New Microsoft.Office.Interop.Excel.Workbook(Microsoft.Office.Core.OpcPackage.Open(PathName))
            Case ".ppt", ".pptx", ".pptm"
                Return New Microsoft.Office.Interop.PowerPoint.Presentation(Microsoft.Office.Core.OpcPackage.Open(PathName))
        End Select
        Throw New COMException("Cannot create ActiveX component.")
    End Function
End Module
