''' <summary>
''' Replacement for pdftotext.exe, which the plan archive starts from its own folder with the PDF's
''' Windows path: it hands the PDF on to Debian's pdftotext (package poppler-utils), which leaves
''' NAME.TXT beside it with CRLF lines.
''' </summary>
Module Pdftotext
    Function Main(Argomenti As String()) As Integer
        Dim Pdf As String = Replace(Argomenti(0), "\", "/")
        Dim Testo As String = IO.Path.ChangeExtension(Pdf, "TXT")
        ' The archive's list upper-cases the file name: take the file it names, whatever its case.
        For Each Nome As String In IO.Directory.GetFiles(IO.Path.GetDirectoryName(Pdf))
            If String.Equals(Nome, Pdf, StringComparison.OrdinalIgnoreCase) Then Pdf = Nome
        Next
        Dim Avvio As New ProcessStartInfo("/usr/bin/pdftotext", "-eol dos """ & Pdf & """ """ & Testo & """") With {.UseShellExecute = False}
        Dim Processo As Process = Process.Start(Avvio)
        Processo.WaitForExit()
        Return Processo.ExitCode
    End Function
End Module
