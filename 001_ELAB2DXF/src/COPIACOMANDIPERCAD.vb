' Builds a CAD command script from a comma-separated drawing export and lets the user copy it out.
' On load, the form reads CopiaXDP.XDP from the Temp folder, strips quotes and lists one record
' per row in ListBox1. It then turns each tagged record into layer, colour and drawing commands,
' shows the script in ListBox2 and writes it to SCR.SCR. The toolbar buttons copy the raw export
' to the clipboard or save that generated script elsewhere, so the save button relies on Load
' having written it first.
Imports System.IO

Public Class COPIACOMANDIPERCAD
    Private Sub ToolStripButton8_Click(sender As Object, e As EventArgs) Handles ToolStripButton8.Click
        RoutineComuni.ScattaUnaFoto()
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ' Disposing the form closes it and ends the toolbar actions.
        Me.Dispose()
    End Sub


    Private Sub COPIACOMANDIPERCAD_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim StrCol As String
        StrCol = GetSetting("OK_GeoMappa", "Configura", "Colore", "Beige")

        BackColor = Color.FromName(StrCol)
        FileRemoto = CartellaOK_Geo & "\Temp\CopiaXDP.XDP"

        Dim Script As String, Campi As Object
        Script = My.Computer.FileSystem.ReadAllText(FileRemoto)
        ' Quotes are removed so that fields split on commas reach the script as bare values.
        Script = Replace(Script, Chr(34), "")
        Campi = Split(Script, vbCrLf)
        ListBox1.Items.AddRange(Campi)

        System.Windows.Forms.Clipboard.Clear()
        ' The angle base is set to east and the direction to counterclockwise before any geometry,
        ' so the arc points below are placed in a fixed frame.
        Script = "ANGBASE 0" & vbCrLf & "ANGDIR 0" & vbCrLf
        ' Four layers are created with their colours, and SIMBOLI is made current as the default.
        Script = Script & "_-LAYER _m SIMBOLI _c 2 SIMBOLI " & vbCrLf & _
            "_-LAYER _m NOMI _c 1 NOMI " & vbCrLf & _
            "_-LAYER _m CERCHI _c 4 CERCHI " & vbCrLf & _
            "_-LAYER _m LINEE _c 3 LINEE " & vbCrLf & _
            "PDMODE 2" & vbCrLf & _
            "PDSIZE 2" & vbCrLf
        Script = Script & "_-LAYER _s SIMBOLI " & vbCrLf
        Script = Script & "ORTHOMODE 0" & vbCrLf
        ' The first field of each record is a tag that picks the command. Records with any other
        ' tag add nothing.
        For iCont = 0 To ListBox1.Items.Count - 1
            Campi = Split(ListBox1.Items(iCont), ",")
            Select Case Campi(0)
                Case "<PUNTO>"
                    Script = Script & "_-LAYER _s SIMBOLI " & vbCrLf
                    Script = Script & "CECOLOR " & Campi(16) & vbCrLf
                    Script = Script & "_POINT" & vbCrLf & Campi(9) & "," & Campi(10) & "," & Campi(11) & vbCrLf
                    Script = Script & "_-LAYER _s NOMI " & vbCrLf
                    Script = Script & "CECOLOR " & Campi(2) & vbCrLf
                    ' The label is placed at the point's X and Y, shifted by fields 12 and 13,
                    ' with field 4 also added on X. Field 4 is the text height, and commas become
                    ' dots so a locale decimal comma is not read as a coordinate separator.
                    Script = Script & "_TEXT" & vbCrLf & Replace((Val(Campi(9)) + Val(Campi(12)) + Val(Campi(4)).ToString), ",", ".") & "," & Replace((Val(Campi(10)) + Val(Campi(13))).ToString, ",", ".") & vbCrLf _
                    & Campi(4) & vbCrLf & "100" & vbCrLf & Campi(1) & vbCrLf
                Case "<LINEA>"
                    Script = Script & "_-LAYER _s LINEE " & vbCrLf
                    Script = Script & "CECOLOR " & Campi(7) & vbCrLf
                    ' The empty line after the second endpoint ends the LINE prompt.
                    Script = Script & "_LINE" & vbCrLf & Campi(1) & "," & Campi(2) & "," & Campi(3) & vbCrLf & Campi(4) & "," & Campi(5) & "," & Campi(6) & vbCrLf & vbCrLf
                Case "<CERCHIO>"
                    Script = Script & "_-LAYER _s CERCHI " & vbCrLf
                    Script = Script & "CECOLOR " & Campi(5) & vbCrLf
                    ' Fields 1 and 2 are the centre and field 4 is the radius. Field 3 is not
                    ' used.
                    Script = Script & "_CIRCLE" & vbCrLf & Campi(1) & "," & Campi(2) & vbCrLf & Campi(4) & vbCrLf
                Case "<ARCO>"
                    Script = Script & "_-LAYER _s CERCHI " & vbCrLf

                    Script = Script & "CECOLOR " & Campi(7) & vbCrLf
                    Script = Script & "_ARC" & vbCrLf

                    Dim SStart, CStart, SMedium, CMedium, SEnd, CEnd As Double

                    ' Multiplying by π/200 turns angles of 400 units per turn into radians. Sine
                    ' gives X and cosine gives Y, so angles run clockwise from the +Y axis. For
                    ' example, centre (10,20), radius 5, start 0 and sweep 100 give a start of
                    ' (10,25), a middle of about (13.54,23.54) and an end of (15,20).
                    SStart = Val(Campi(1)) + (Val(Campi(4)) * Math.Sin((Val(Campi(5))) * Math.PI / 200))
                    CStart = Val(Campi(2)) + (Val(Campi(4)) * Math.Cos((Val(Campi(5))) * Math.PI / 200))

                    ' The midpoint is at half the sweep in Campi(6), so the arc is drawn through
                    ' three points.
                    SMedium = Val(Campi(1)) + (Val(Campi(4)) * Math.Sin(((Val(Campi(5)) + (Val(Campi(6)) / 2))) * Math.PI / 200))
                    CMedium = Val(Campi(2)) + (Val(Campi(4)) * Math.Cos(((Val(Campi(5)) + (Val(Campi(6)) / 2))) * Math.PI / 200))

                    SEnd = Val(Campi(1)) + (Val(Campi(4)) * Math.Sin(((Val(Campi(5)) + Val(Campi(6))) * Math.PI / 200)))
                    CEnd = Val(Campi(2)) + (Val(Campi(4)) * Math.Cos(((Val(Campi(5)) + Val(Campi(6))) * Math.PI / 200)))

                    Script = Script & SStart.ToString.Replace(",", ".") & "," & CStart.ToString.Replace(",", ".") & vbCrLf
                    Script = Script & SMedium.ToString.Replace(",", ".") & "," & CMedium.ToString.Replace(",", ".") & vbCrLf
                    Script = Script & SEnd.ToString.Replace(",", ".") & "," & CEnd.ToString.Replace(",", ".") & vbCrLf
                Case "<TESTO>"
                    ' No layer or colour is set here, so the text keeps whatever the previous
                    ' record left current.
                    Script = Script & "_TEXT" & vbCrLf & Campi(1) & "," & Campi(2) & vbCrLf & Campi(4) & vbCrLf & "100" & vbCrLf & Campi(10) & vbCrLf
            End Select
        Next
        ' Zoom extents runs last so the whole drawing is in view after the script runs.
        Script = Script & "_ZOOM _E" & vbCrLf
        ListBox2.Items.AddRange(Split(Script, vbCrLf))
        FileLocale = CartellaOK_Geo & "\TEMP\SCR.SCR"
        ' The file is overwritten each time the form loads and is written as ASCII.
        My.Computer.FileSystem.WriteAllText(FileLocale, Script, False, System.Text.Encoding.ASCII)
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        FileRemoto = CartellaOK_Geo & "\Temp\CopiaXDP.XDP"
        Dim Testo As String
        Testo = My.Computer.FileSystem.ReadAllText(FileRemoto)
        ' The clipboard gets the export file as it is, with its quotes, not the generated script.
        Clipboard.SetText(Testo)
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
                    ' The True argument overwrites an existing file at the chosen path. A copy
                    ' failure is shown to the user rather than thrown.
                    File.Copy(FileLocale, destinationPath, True)
                    MessageBox.Show("File copiato con successo!", "Operazione completata", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Catch ex As Exception
                    MessageBox.Show($"Si è verificato un errore durante la copia: {ex.Message}", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub

End Class
