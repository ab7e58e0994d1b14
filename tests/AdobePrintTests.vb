Public Class AdobePrintTests
    Private Const JobControlKey As String = "Software\Adobe\Acrobat Distiller\PrinterJobControl"

    Private Shared Function AdobePdfJobs() As Integer
        Using lpstat As Process = Process.Start(New ProcessStartInfo("lpstat", "-W completed -o") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return lpstat.StandardOutput.ReadToEnd().Split(ControlChars.Lf).Count(Function(line) line.StartsWith("Adobe%20PDF-"))
        End Using
    End Function

    Private Shared Function PdfText(file As String) As String
        Using pdftotext As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & file & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return pdftotext.StandardOutput.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub TestPrintNamesThePdfAndPrintsTheTextToAdobePdf()
        Registry.CurrentUser.DeleteSubKeyTree(JobControlKey, False)
        Dim pdfFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Directory.CreateDirectory(pdfFolder)
        Dim pdfsBefore As String() = Directory.GetFiles(pdfFolder)
        Dim jobsBefore As Integer = AdobePdfJobs()

        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PELLARELAdobePrint.exe") & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Using program As Process = Process.Start(start)
            If Not program.WaitForExit(60000) Then program.Kill()
            Assert.True(program.HasExited AndAlso program.ExitCode = 0, "the program stopped at a message box")
        End Using

        Dim pdf As String
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(JobControlKey)
            pdf = CStr(key.GetValue(key.GetValueNames().Single()))
        End Using
        Assert.StartsWith(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Temp\PELLAREL Tools\PELLARELAdobePDF_", pdf)
        Assert.EndsWith(".pdf", pdf)
        Assert.False(File.Exists(Path.ChangeExtension(pdf, ".txt")))

        Dim printed As String = Nothing
        For wait As Integer = 1 To 60
            printed = Directory.GetFiles(pdfFolder).Except(pdfsBefore).FirstOrDefault()
            If printed IsNot Nothing AndAlso AdobePdfJobs() > jobsBefore Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.NotNull(printed)
        Assert.Contains("PELLAREL Adobe Test Print", PdfText(printed))
    End Sub
End Class
