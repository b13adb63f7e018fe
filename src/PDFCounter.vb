''' <summary>
''' Passes a PDF's text to addString by running xdoc2txt.exe on the file and reading its whole
''' standard output.
''' </summary>
Public Class PDFCounter
    Inherits Counter
    Private PDFFileName As String

    Public Sub New(ByVal fileName As String)
        PDFFileName = fileName
    End Sub

    Public Overrides Sub ExtractText()
        Dim xsub As New Process
        Try
            xsub.StartInfo.FileName = "xdoc2txt.exe"
            xsub.StartInfo.Arguments = "-o=0 """ + PDFFileName + """"
            xsub.StartInfo.UseShellExecute = False
            xsub.StartInfo.RedirectStandardOutput = True
            xsub.StartInfo.CreateNoWindow = True
            xsub.Start()
            ' Reading to the end before WaitForExit keeps a full output pipe from blocking the
            ' child process.
            addString(xsub.StandardOutput.ReadToEnd)
            xsub.WaitForExit()
        Catch ex As OperationCanceledException
            Throw
        Finally
            xsub.Close()
            xsub.Dispose()
        End Try
    End Sub

End Class
