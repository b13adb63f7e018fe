' Stand-in for xdoc2txt.exe: writes the text of the PDF named by the last argument to standard output.
Module Xdoc2txt
    Function Main(ByVal args As String()) As Integer
        If args.Length = 0 Then Return 1
        Using doc As PdfDocument = PdfDocument.Open(args(args.Length - 1)),
                output As New StreamWriter(Console.OpenStandardOutput(), New UTF8Encoding(True))
            output.NewLine = vbCrLf
            For Each page In doc.GetPages()
                output.WriteLine(page.Text)
            Next
        End Using
        Return 0
    End Function
End Module
