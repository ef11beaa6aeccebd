Imports System.IO

''' <summary>
''' Converts the exported drawing into a CAD script on load and shows source and script side by
''' side.
''' </summary>
Public Class COPIACOMANDIPERCAD
    Private Sub ToolStripButton8_Click(sender As Object, e As EventArgs) Handles ToolStripButton8.Click
        RoutineComuni.ScattaUnaFoto()
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        Me.Dispose()
    End Sub


    Private Sub COPIACOMANDIPERCAD_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim StrCol As String
        StrCol = GetSetting("OK_GeoMappa", "Configura", "Colore", "Beige")

        BackColor = Color.FromName(StrCol)
        FileRemoto = CartellaOK_Geo & "\Temp\CopiaXDP.XDP"

        Dim FSO As String, VBAR As Object
        FSO = My.Computer.FileSystem.ReadAllText(FileRemoto)
        FSO = Replace(FSO, Chr(34), "")
        VBAR = Split(FSO, vbCrLf)
        ListBox1.Items.AddRange(VBAR)

        System.Windows.Forms.Clipboard.Clear()
        FSO = "ANGBASE 0" & vbCrLf & "ANGDIR 0" & vbCrLf
        FSO = FSO & "_-LAYER _m SIMBOLI _c 2 SIMBOLI " & vbCrLf & _
            "_-LAYER _m NOMI _c 1 NOMI " & vbCrLf & _
            "_-LAYER _m CERCHI _c 4 CERCHI " & vbCrLf & _
            "_-LAYER _m LINEE _c 3 LINEE " & vbCrLf & _
            "PDMODE 2" & vbCrLf & _
            "PDSIZE 2" & vbCrLf
        FSO = FSO & "_-LAYER _s SIMBOLI " & vbCrLf
        FSO = FSO & "ORTHOMODE 0" & vbCrLf
        For iCont = 0 To ListBox1.Items.Count - 1
            ' Fields are comma-separated with the quotes already removed. A record shorter than
            ' the highest index used throws and stops the load.
            VBAR = Split(ListBox1.Items(iCont), ",")
            ' Unknown tags and empty lines, including the one after a final CrLf, add nothing.
            Select Case VBAR(0)
                Case "<PUNTO>"
                    FSO = FSO & "_-LAYER _s SIMBOLI " & vbCrLf
                    FSO = FSO & "CECOLOR " & VBAR(16) & vbCrLf
                    FSO = FSO & "_POINT" & vbCrLf & VBAR(9) & "," & VBAR(10) & "," & VBAR(11) & vbCrLf
                    FSO = FSO & "_-LAYER _s NOMI " & vbCrLf
                    FSO = FSO & "CECOLOR " & VBAR(2) & vbCrLf
                    ' The commas are replaced for the same reason: a decimal comma would split the
                    ' coordinate.
                    FSO = FSO & "_TEXT" & vbCrLf & Replace((Val(VBAR(9)) + Val(VBAR(12)) + Val(VBAR(4)).ToString), ",", ".") & "," & Replace((Val(VBAR(10)) + Val(VBAR(13))).ToString, ",", ".") & vbCrLf _
                    & VBAR(4) & vbCrLf & "100" & vbCrLf & VBAR(1) & vbCrLf
                Case "<LINEA>"
                    FSO = FSO & "_-LAYER _s LINEE " & vbCrLf
                    FSO = FSO & "CECOLOR " & VBAR(7) & vbCrLf
                    ' The blank line ends LINE, which otherwise keeps asking for further points.
                    FSO = FSO & "_LINE" & vbCrLf & VBAR(1) & "," & VBAR(2) & "," & VBAR(3) & vbCrLf & VBAR(4) & "," & VBAR(5) & "," & VBAR(6) & vbCrLf & vbCrLf
                Case "<CERCHIO>"
                    FSO = FSO & "_-LAYER _s CERCHI " & vbCrLf
                    FSO = FSO & "CECOLOR " & VBAR(5) & vbCrLf
                    FSO = FSO & "_CIRCLE" & vbCrLf & VBAR(1) & "," & VBAR(2) & vbCrLf & VBAR(4) & vbCrLf
                Case "<ARCO>"
                    FSO = FSO & "_-LAYER _s CERCHI " & vbCrLf

                    FSO = FSO & "CECOLOR " & VBAR(7) & vbCrLf
                    FSO = FSO & "_ARC" & vbCrLf

                    Dim SStart, CStart, SMedium, CMedium, SEnd, CEnd As Double

                    ' Angles are in gons (400 per turn), so Math.PI / 200 converts them to
                    ' radians. Sin gives X and Cos gives Y, so angles run clockwise from north.
                    ' For example, centre 100,50, radius 10 and start 100 gon give 110,50.
                    SStart = Val(VBAR(1)) + (Val(VBAR(4)) * Math.Sin((Val(VBAR(5))) * Math.PI / 200))
                    CStart = Val(VBAR(2)) + (Val(VBAR(4)) * Math.Cos((Val(VBAR(5))) * Math.PI / 200))

                    ' The midpoint is at half the sweep in VBAR(6), so the arc is drawn through
                    ' three points.
                    SMedium = Val(VBAR(1)) + (Val(VBAR(4)) * Math.Sin(((Val(VBAR(5)) + (Val(VBAR(6)) / 2))) * Math.PI / 200))
                    CMedium = Val(VBAR(2)) + (Val(VBAR(4)) * Math.Cos(((Val(VBAR(5)) + (Val(VBAR(6)) / 2))) * Math.PI / 200))

                    SEnd = Val(VBAR(1)) + (Val(VBAR(4)) * Math.Sin(((Val(VBAR(5)) + Val(VBAR(6))) * Math.PI / 200)))
                    CEnd = Val(VBAR(2)) + (Val(VBAR(4)) * Math.Cos(((Val(VBAR(5)) + Val(VBAR(6))) * Math.PI / 200)))

                    ' ToString follows the current culture. A decimal comma would clash with the
                    ' comma between X and Y, so it becomes a point.
                    FSO = FSO & SStart.ToString.Replace(",", ".") & "," & CStart.ToString.Replace(",", ".") & vbCrLf
                    FSO = FSO & SMedium.ToString.Replace(",", ".") & "," & CMedium.ToString.Replace(",", ".") & vbCrLf
                    FSO = FSO & SEnd.ToString.Replace(",", ".") & "," & CEnd.ToString.Replace(",", ".") & vbCrLf
                Case "<TESTO>"
                    ' No layer or colour is set here, so the text takes whatever the previous
                    ' record left.
                    FSO = FSO & "_TEXT" & vbCrLf & VBAR(1) & "," & VBAR(2) & vbCrLf & VBAR(4) & vbCrLf & "100" & vbCrLf & VBAR(10) & vbCrLf
            End Select
        Next
        FSO = FSO & "_ZOOM _E" & vbCrLf
        ListBox2.Items.AddRange(Split(FSO, vbCrLf))
        FileLocale = CartellaOK_Geo & "\TEMP\SCR.SCR"
        ' ASCII turns non-ASCII characters into '?', and any earlier script is overwritten.
        My.Computer.FileSystem.WriteAllText(FileLocale, FSO, False, System.Text.Encoding.ASCII)
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        FileRemoto = CartellaOK_Geo & "\Temp\CopiaXDP.XDP"
        Dim File As String
        File = My.Computer.FileSystem.ReadAllText(FileRemoto)
        Clipboard.SetText(File)
        MsgBox("Fatto!")
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        FileLocale = CartellaOK_Geo & "\temp\SCR.SCR"

        Using saveFileDialog As New SaveFileDialog()
            ' Imposta il titolo della finestra
            saveFileDialog.Title = "Scegli dove copiare il file"

            ' Suggerisci il nome del file di destinazione
            saveFileDialog.FileName = Path.GetFileName(CartellaOK_Geo & "\temp\SCR.SCR")

            ' (Opzionale) Filtra per il tipo di file in base all'estensione del file sorgente
            Dim fileExtension As String = Path.GetExtension(FileLocale)
            saveFileDialog.Filter = $"File ({fileExtension})|*{fileExtension}|Tutti i file (*.*)|*.*"

            ' Mostra il dialog e verifica se l'utente ha confermato
            If saveFileDialog.ShowDialog() = DialogResult.OK Then
                Dim destinationPath As String = saveFileDialog.FileName

                ' Copia il file selezionato al percorso scelto
                Try
                    ' True overwrites an existing file at the chosen path.
                    File.Copy(FileLocale, destinationPath, True)
                    MessageBox.Show("File copiato con successo!", "Operazione completata", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Catch ex As Exception
                    MessageBox.Show($"Si è verificato un errore durante la copia: {ex.Message}", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub

End Class
