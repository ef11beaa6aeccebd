' Lists the PDF plans kept in the PlanimetriePDF archive folder under CartellaOK_Geo and offers
' several ways to pull data from the one selected in ListBox1. Selecting a file runs pdftotext on
' it, splits the text into pieces in ListBox2 and keeps the labelled ones in ListBox3. Toolbar
' buttons open the folder or the file, hand a copy to Planimetrie2dxf.exe, copy text through the
' viewer and the clipboard, or turn the line segments in the PDF's compressed streams into an EMP
' text file. Handlers share FileRemoto and FileLocale, and each rebuilds FileRemoto from the
' current selection before use.
Imports System.IO
Imports System.IO.Compression
Imports System.Text.RegularExpressions

Public Class PlanimetriePDF
    Private Sub PlanimetriePDF_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim NomeColore As String
        NomeColore = GetSetting("OK_GeoMappa", "Configura", "Colore", "White")
        Me.BackColor = Color.FromName(NomeColore)
        Me.Text = CartellaOK_Geo & "\ARCHIVI\PlanimetriePDF\"
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ' Names are upper-cased before the extension test, so ".pdf" and ".PDF" both match, and
        ' ListBox1 holds upper-case names that are later joined back onto the folder path.
        For Each FileNelloStorico As String In My.Computer.FileSystem.GetFiles(CartellaOK_Geo & "\ARCHIVI\PlanimetriePDF\")
            If IO.Path.GetExtension(UCase(FileNelloStorico)) = ".PDF" Then
                ListBox1.Items.Add(IO.Path.GetFileName(UCase(FileNelloStorico)))
            End If
        Next
        ' When Logato is 10, each ToolStrip placed directly on the form is disabled, so only list
        ' browsing stays available; Me.Controls does not reach controls nested in containers.
        If Logato = 10 Then
            For Each ctrl As Control In Me.Controls
                If TypeOf ctrl Is ToolStrip Then
                    ctrl.Enabled = False
                End If
            Next
        End If
    End Sub




    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim pdftotextPath As String = Application.StartupPath & "\pdftotext.exe"
        FileRemoto = CartellaOK_Geo & "\ARCHIVI\PlanimetriePDF\" & ListBox1.Items(ListBox1.SelectedIndex)
        FileLocale = System.IO.Path.ChangeExtension(FileRemoto, "TXT")
        ' The old TXT is deleted so that a failed conversion cannot leave a previous result to be
        ' read further down.
        If Dir(FileLocale) <> "" Then Kill(FileLocale)

        ' Creare un Process per eseguire pdftotext.exe
        Dim Conversione As New Process()
        With Conversione
            .StartInfo.FileName = pdftotextPath
            ' Quoting keeps a path with spaces as one argument; given only an input file,
            ' pdftotext writes the text beside it under the same name with a .txt extension, which
            ' is the path FileLocale predicts.
            .StartInfo.Arguments = $"""{FileRemoto}"""
            .StartInfo.UseShellExecute = False
            .StartInfo.RedirectStandardOutput = True
            .StartInfo.CreateNoWindow = True
        End With

        ' Avviare il processo e attendere il completamento
        Conversione.Start()
        ' The wait ensures the TXT is complete before it is read.
        Conversione.WaitForExit()

        ' Chiudere il processo
        Conversione.Close()
        ' A PDF that the converter can't read, such as a protected one, leaves no text and so empty
        ' lists.
        Dim Testo As String = ""
        If Dir(FileLocale) <> "" Then Testo = My.Computer.FileSystem.ReadAllText(FileLocale)
        ' Replace makes one pass over non-overlapping pairs, so four consecutive line breaks
        ' become two and a blank line can survive.
        Testo = Replace(Testo, vbCrLf & vbCrLf, vbCrLf)
        Dim Righe = Split(Testo, vbCrLf)
        Dim Parti
        ListBox2.Items.Clear()
        ' The loop stops at UBound - 1, so the piece after the last line break, which is empty
        ' when the text ends with one, is skipped.
        For i = 0 To UBound(Righe) - 1
            ' Each line is split at every hyphen, so "A - B" becomes the two items "A " and " B".
            Parti = Split(Righe(i), "-")
            ListBox2.Items.AddRange(Parti)
        Next i
        ListBox3.Items.Clear()
        For i = 0 To ListBox2.Items.Count - 1
            ' A piece containing several of the keywords is added once for each keyword it
            ' matches.
            If InStr(ListBox2.Items(i), "Comune") > 0 Then ListBox3.Items.Add(ListBox2.Items(i))
            If InStr(ListBox2.Items(i), "Foglio") > 0 Then
                ListBox3.Items.Add(Replace(ListBox2.Items(i), "< ", ""))
            End If
            If InStr(ListBox2.Items(i), "Particella") > 0 Then ListBox3.Items.Add(ListBox2.Items(i))
            If InStr(ListBox2.Items(i), "Subalterno") > 0 Then
                ' Only the text before "> " is kept, so "Subalterno 3 > x" gives "Subalterno 3 ".
                Parti = Split(ListBox2.Items(i), "> ")
                ListBox3.Items.Add(Parti(0))

            End If
            ' InStr returning 1 means this keeps only pieces that start with the phrase.
            If InStr(ListBox2.Items(i), "Data presentazione") = 1 Then ListBox3.Items.Add(ListBox2.Items(i))
        Next


    End Sub


    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Process.Start(CartellaOK_Geo & "\ARCHIVI\PlanimetriePDF\")
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        ScattaUnaFoto()
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ' With no plan chosen in the list there is nothing to act on.
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        FileRemoto = CartellaOK_Geo & "\ARCHIVI\PlanimetriePDF\" & ListBox1.Items(ListBox1.SelectedIndex)
        Process.Start(FileRemoto)
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        ' Kill with a wildcard raises an error when no file matches, so each folder is checked
        ' with Dir first.
        If Dir("c:\docs\*.*") <> "" Then Kill("c:\docs\*.*")
        If Dir(CartellaOK_Geo & "\temp\*.*") <> "" Then Kill(CartellaOK_Geo & "\temp\*.*")
        IO.Directory.CreateDirectory(CartellaOK_Geo & "\ARCHIVI\PlanimetriePDF\TEMP")
        If Dir(CartellaOK_Geo & "\ARCHIVI\PlanimetriePDF\TEMP\*.*") <> "" Then Kill(CartellaOK_Geo & "\ARCHIVI\PlanimetriePDF\TEMP\*.*")
        ' "temp" names the same folder as "TEMP" because Windows paths ignore case.
        FileRemoto = CartellaOK_Geo & "\ARCHIVI\PlanimetriePDF\temp"
        FileCopy(CartellaOK_Geo & "\ARCHIVI\PlanimetriePDF\" & ListBox1.Items(ListBox1.SelectedIndex), FileRemoto & "\" & ListBox1.Items(ListBox1.SelectedIndex))
        ' The converter works on the copy, and Process.Start returns without waiting for it.
        Process.Start(Application.StartupPath & "\Planimetrie2dxf.exe", $"""{FileRemoto}\{ListBox1.Items(ListBox1.SelectedIndex)}""")
    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        Dim Ritardo As Integer = 3
        ' Clearing first means a failed copy leaves GetText returning empty text rather than older
        ' clipboard contents.
        My.Computer.Clipboard.Clear()
        FileRemoto = CartellaOK_Geo & "\ARCHIVI\PlanimetriePDF\" & ListBox1.Items(ListBox1.SelectedIndex)
        Process.Start(FileRemoto)
        ' Each sleep blocks the UI thread, nine seconds in all; the keystrokes go to whichever
        ' window has focus, which relies on the viewer being in front by then.
        System.Threading.Thread.Sleep(Ritardo * 1000)
        SendKeys.SendWait("^a")
        System.Threading.Thread.Sleep(Ritardo * 1000)
        SendKeys.SendWait("^c")
        System.Threading.Thread.Sleep(Ritardo * 1000)
        Dim Righe
        Dim MioTesto As String = My.Computer.Clipboard.GetText()
        Righe = Split(MioTesto, vbCrLf)
        ListBox2.Items.Clear()
        ListBox2.Items.AddRange(Righe)
        ChiudiVisualizzatorePdf(FileRemoto)
    End Sub

    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click
        If ListBox1.SelectedIndex < 0 Then Exit Sub

        Dim IndicePunto As Integer
        Dim PrimoPunto As String
        Dim Punto As String
        Dim Emp As String
        Dim Linee As String
        Dim PuntoIniziale As String
        FileRemoto = CartellaOK_Geo & "\ARCHIVI\PlanimetriePDF\" & ListBox1.Items(ListBox1.SelectedIndex)
        If Not System.IO.File.Exists(FileRemoto) Then
            Console.WriteLine("File non trovato.")
            Exit Sub
        Else

            Dim fileContent As String = System.IO.File.ReadAllText(FileRemoto)
            Try
                ' Legge tutti i byte del PDF
                Dim pdfBytes As Byte() = File.ReadAllBytes(FileRemoto)
                ' ASCII decoding gives one character per byte, so match positions in pdfContent
                ' are byte offsets in pdfBytes and Array.Copy below can take the raw stream bytes.
                Dim pdfContent As String = System.Text.Encoding.ASCII.GetString(pdfBytes)
                ' Pattern per individuare gli stream zlibbed
                Dim streamPattern As String = "stream\r?\n(.*?)\r?\nendstream"
                ' Singleline lets the dot cross line breaks, and the lazy group stops at the first
                ' endstream after each stream keyword.
                Dim streamMatches As MatchCollection = Regex.Matches(pdfContent, streamPattern, RegexOptions.Singleline)
                For Each streamMatch As Match In streamMatches
                    Dim startPos As Integer = streamMatch.Groups(1).Index
                    Dim length As Integer = streamMatch.Groups(1).Length
                    Dim compressedBytes As Byte() = New Byte(length - 1) {}
                    Array.Copy(pdfBytes, startPos, compressedBytes, 0, length)
                    ' Decomprime il contenuto
                    Dim decompressedText As String = DecomprimiZlib(compressedBytes)

                    ' Elabora il contenuto decompresso
                    If Not String.IsNullOrEmpty(decompressedText) Then
                        ' Matches a move-to followed directly by a line-to, "x1 y1 m x2 y2 l", one
                        ' segment per match.
                        Dim pattern As String = "([-?0-9.]+)\s+([-?0-9.]+)\s+m\s+([-?0-9.]+)\s+([-?0-9.]+)\s+l"
                        Dim lineRegex As New Regex(pattern)
                        Dim matches As MatchCollection = lineRegex.Matches(decompressedText)
                        For Each mat As Match In matches
                            Dim x1 As String = mat.Groups(1).Value
                            Dim y1 As String = mat.Groups(2).Value
                            Dim x2 As String = mat.Groups(3).Value
                            Dim y2 As String = mat.Groups(4).Value
                            ' Each segment takes two point numbers, y written before x: "10 20 m
                            ' 30 40 l" gives "8|1|20|10|", "8|2|40|30|" and the line
                            ' "7|2|1|2|NC|", and the next segment uses 3 and 4.
                            IndicePunto += 1
                            If IndicePunto = 1 Then PrimoPunto = "|" & y1 & "|" & x1 & "|"
                            Punto = "|" & y1 & "|" & x1 & "|"
                            ' A "-" separator is written before any later segment whose start
                            ' point equals the first segment's start.
                            If IndicePunto > 1 And PrimoPunto = Punto Then Emp &= "-" & vbCrLf
                            Emp &= "8|" & IndicePunto.ToString & "|" & y1 & "|" & x1 & "|" & vbCrLf
                            PuntoIniziale = IndicePunto.ToString
                            IndicePunto += 1
                            Emp &= "8|" & IndicePunto.ToString & "|" & y2 & "|" & x2 & "|" & vbCrLf
                            ' Punto is reused here to hold the end point number for the line record.
                            Punto = IndicePunto.ToString
                            Linee &= "7|2|" & PuntoIniziale & "|" & Punto & "|NC|" & vbCrLf
                        Next

                    End If
                Next
                ' Point records come first and line records after them, between the header and
                ' trailer; an exception before this step skips it, leaving only the records
                ' gathered so far.
                Emp = "0|AUTOALLESTITO|0|0|0|0|0|0|0|" & vbCrLf & Emp & Linee & "6|INQUADRAMENTO|0|0|1|0|0|0|" & vbCrLf
            Catch ex As Exception
            End Try
            ' The EMP file beside the PDF is overwritten, not appended to.
            My.Computer.FileSystem.WriteAllText(System.IO.Path.ChangeExtension(FileRemoto, "EMP"), Emp, False, System.Text.Encoding.ASCII)
            MsgBox(Emp)
        End If
    End Sub
    ''' <summary>
    ''' Strips the 2-byte zlib header, because DeflateStream reads raw deflate data, and returns the
    ''' decompressed bytes as ASCII text; input under 3 bytes or any decompression error gives
    ''' Nothing.
    ''' </summary>
    Public Function DecomprimiZlib(ByVal bytesCompresi As Byte()) As String
        If bytesCompresi.Length < 3 Then Return Nothing ' Dimensione minima per zlib

        Try
            Using inputStream As New MemoryStream(bytesCompresi, 2, bytesCompresi.Length - 2) ' Salta primi 2 byte di zlib
                Using decompressionStream As New DeflateStream(inputStream, CompressionMode.Decompress)
                    Using outputStream As New MemoryStream()
                        decompressionStream.CopyTo(outputStream)
                        Return System.Text.Encoding.ASCII.GetString(outputStream.ToArray()) ' Restituisce il testo decompresso
                    End Using
                End Using
            End Using
        Catch
            Return Nothing ' Se qualcosa va storto, scarta lo stream
        End Try
    End Function
End Class
