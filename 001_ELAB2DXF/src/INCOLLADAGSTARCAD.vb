' Turns a text listing of drawing entities into one pipe-separated record for each line, point,
' circle, arc, text or lightweight polyline, taking the listing from the clipboard or from a saved
' temp file. The form's Load event runs GSTARCAD, which shows the raw lines in ListBox1 and the
' built records in ListBox2. Parsing is a single pass driven by three locals shared across lines:
' the current entity kind, the record being built and the last layer name seen. The records are
' then written to Lista.TXT, and the cleaned raw listing back to DALista.TXT.
Imports System
Public Class INCOLLADAGSTARCAD
    Private Sub INCOLLADAGSTARCAD_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The listing is parsed and both files are written as soon as the form opens.
        Call GSTARCAD()
    End Sub
    Private Sub ToolStripButton8_Click(sender As Object, e As EventArgs) Handles ToolStripButton8.Click
        Call RoutineComuni.ScattaUnaFoto()
    End Sub
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ' Dispose closes the form and releases its controls.
        Me.Dispose()
    End Sub
    Public Sub GSTARCAD()
        Dim Riga As String
        Dim wCod As String
        Dim wChiave As String
        Dim wLayer As String
        ' Uses "Beige" when no background colour has been saved under these keys.
        Dim NomeColore As String = GetSetting("OK_GeoMappa", "Configura", "Colore", "Beige")
        Me.BackColor = Color.FromName(NomeColore)
        ' Clipboard text takes priority, and the saved listing is read only when the clipboard
        ' holds no text.
        If Clipboard.ContainsText() = False Then
            FileRemoto = CartellaOK_Geo & "\Temp\DALISTA.TXT"
            ' Dir returns an empty string when the file does not exist, which stops the run before
            ' any list or file is touched.
            If Dir(FileRemoto) <> "" Then
                Riga = My.Computer.FileSystem.ReadAllText(FileRemoto)
            Else
                MsgBox("Non sono presenti in memoria Entità da caricare!")
                Exit Sub
            End If
        Else
            Riga = Clipboard.GetText()
        End If
        Riga = Trim(Riga)
        Dim Righe = Split(Riga, vbCrLf)
        Me.ListBox1.Items.Clear()
        Me.ListBox2.Items.Clear()
        Me.ListBox1.Items.AddRange(Righe)
        ' Walks backwards so that removing an item does not shift the indexes still to be visited.
        For i As Integer = Me.ListBox1.Items.Count - 1 To 0 Step -1
            Riga = Trim(Me.ListBox1.Items(i))
            If Riga = "Premere INVIO per continuare:" Then
                Me.ListBox1.Items.RemoveAt(i)
            End If
        Next
        ' wCod, wChiave and wLayer start as Nothing, which VB compares equal to "" and joins as
        ' empty text, so the first checks behave as they would for empty strings.
        For i As Integer = 0 To Me.ListBox1.Items.Count - 1
            Riga = Trim(Me.ListBox1.Items(i))
            ' Labels of the form "Point:" are rewritten to "Punto:" so the PUNTO and LWPOLYLINE
            ' checks match either form; the item in ListBox1 itself is not changed.
            Riga = Replace(Riga, "Point:", "Punto:")
            ' Only a line that is exactly one of these words starts a new entity; every other line
            ' is read according to the kind last set here.
            If Riga = "LINEA" Or Riga = "PUNTO" Or Riga = "CERCHIO" Or Riga = "ARCO" Or Riga = "TESTO" Or Riga = "LWPOLYLINE" Then
                ' A header right after a polyline's last vertex ends that polyline first.
                If wCod = "LWPOLYLINE" And wChiave <> "" Then
                    Me.ListBox2.Items.Add(wCod & wChiave & "|" & wLayer)
                    wChiave = ""
                End If
                wCod = Riga
            End If
            ' The text after the first six characters is kept as the layer and stays in force
            ' until the next Layer line, so each record takes the layer last seen before it is
            ' emitted.
            If InStr(Riga, "Layer:") > 0 Then
                wLayer = Trim(Mid(Riga, 7))
            End If
            ' After a record is emitted wCod is "", which matches no case, so lines are skipped
            ' until the next header.
            Select Case wCod
                Case "LINEA"
                    ' For "Punto di inserimento: X=1.0  Y=2.0  Z=0.0" these steps leave "1.0 2.0
                    ' 0.0", and wChiave becomes "LINEA|1.0 2.0 0.0", still with spaces.
                    If InStr(Riga, "Punto di inserimento:") > 0 Then
                        Riga = Replace(Riga, "Punto di inserimento:", "")
                        Riga = Replace(Riga, "  ", " ")
                        Riga = Replace(Riga, "X=", "")
                        Riga = Replace(Riga, "Y=", "")
                        Riga = Replace(Riga, "Z=", "")
                        wChiave = wCod & "|" & Trim(Riga)
                    End If
                    If InStr(Riga, "Al punto") > 0 Then
                        Riga = Replace(Riga, "Al punto:", "")
                        Riga = Replace(Riga, "  ", " ")
                        Riga = Replace(Riga, "X=", "")
                        Riga = Replace(Riga, "Y=", "")
                        Riga = Replace(Riga, "Z=", "")
                        ' Riga is not trimmed, so its leading space joins the two points: with "Al
                        ' punto: X=3.0  Y=4.0  Z=0.0" the record is
                        ' "LINEA|1.0,2.0,0.0,3.0,4.0,0.0|layer", six numbers in one field.
                        Me.ListBox2.Items.Add(Replace(wChiave & Riga, " ", ",") & "|" & wLayer)
                        Riga = ""
                        wChiave = ""
                        wCod = ""
                    End If
                Case "PUNTO"
                    If InStr(Riga, "Punto:") > 0 Then
                        Riga = Replace(Riga, "Punto:", "")
                        Riga = Replace(Riga, "  ", " ")
                        Riga = Replace(Riga, "X=", "")
                        Riga = Replace(Riga, "Y=", "")
                        Riga = Replace(Riga, "Z=", "")
                        ' A point needs only this one line, so its record "PUNTO|x,y,z|layer" is
                        ' emitted at once.
                        wChiave = wCod & "|" & Replace(Trim(Riga), " ", ",")
                        Me.ListBox2.Items.Add(wChiave & "|" & wLayer)
                        Riga = ""
                        wChiave = ""
                        wCod = ""
                    End If
                Case "LWPOLYLINE"
                    If InStr(Riga, "Punto:") > 0 Then
                        Riga = Replace(Riga, "Punto:", "")
                        Riga = Replace(Riga, "  ", " ")
                        Riga = Replace(Riga, "X=", "")
                        Riga = Replace(Riga, "Y=", "")
                        Riga = Replace(Riga, "Z=", "")
                        ' Each vertex adds "|x,y,z". The first non-vertex line after at least one
                        ' vertex ends the polyline, and so does a header or the end of the listing.
                        wChiave = wChiave & "|" & Replace(Trim(Riga), " ", ",")
                    Else
                        ' Lines before the first vertex leave wChiave empty and are ignored, so
                        ' the polyline's property lines do not end it early. The finished record
                        ' reads "LWPOLYLINE|x,y,z|x,y,z|...|layer".
                        If wChiave <> "" Then
                            Me.ListBox2.Items.Add(wCod & wChiave & "|" & wLayer)
                            Riga = ""
                            wChiave = ""
                            wCod = ""
                        End If
                    End If
                Case "TESTO"
                    If InStr(Riga, "Punto iniziale:") > 0 Then
                        Riga = Replace(Riga, "Punto iniziale:", "")
                        Riga = Replace(Riga, "  ", " ")
                        Riga = Replace(Riga, "X=", "")
                        Riga = Replace(Riga, "Y=", "")
                        Riga = Replace(Riga, "Z=", "")
                        ' Fields are appended in the order their lines arrive, and the expected
                        ' order gives "TESTO|x,y,z|height|contents|rotation|layer".
                        wChiave = wCod & "|" & Replace(Trim(Riga), " ", ",")
                    End If
                    If InStr(Riga, "Altezza:") > 0 Then
                        Riga = Replace(Riga, "Altezza:", "")
                        wChiave = wChiave & "|" & Trim(Riga)
                    End If
                    If InStr(Riga, "Contenuti:") > 0 Then
                        Riga = Replace(Riga, "Contenuti:", "")
                        wChiave = wChiave & "|" & Trim(Riga)
                    End If
                    ' The rotation line completes the text record.
                    If InStr(Riga, "Angolo di rotazione:") > 0 Then
                        Riga = Replace(Riga, "Angolo di rotazione:", "")
                        wChiave = wChiave & "|" & Trim(Riga)
                        Me.ListBox2.Items.Add(wChiave & "|" & wLayer)
                        Riga = ""
                        wChiave = ""
                        wCod = ""
                    End If
                Case "CERCHIO"
                    If InStr(Riga, "Punto centrale:") > 0 Then
                        Riga = Replace(Riga, "Punto centrale:", "")
                        Riga = Replace(Riga, "  ", " ")
                        Riga = Replace(Riga, "X=", "")
                        Riga = Replace(Riga, "Y=", "")
                        Riga = Replace(Riga, "Z=", "")
                        ' A circle becomes "CERCHIO|x,y,z|radius|layer" and is emitted at the
                        ' Raggio line.
                        wChiave = wCod & "|" & Replace(Trim(Riga), " ", ",")
                    End If
                    If InStr(Riga, "Raggio:") > 0 Then
                        Riga = Replace(Riga, "Raggio:", "")
                        wChiave = wChiave & "|" & Trim(Riga)
                        Me.ListBox2.Items.Add(wChiave & "|" & wLayer)
                        Riga = ""
                        wChiave = ""
                        wCod = ""
                    End If
                Case "ARCO"
                    If InStr(Riga, "Punto centrale:") > 0 Then
                        Riga = Replace(Riga, "Punto centrale:", "")
                        Riga = Replace(Riga, "  ", " ")
                        Riga = Replace(Riga, "X=", "")
                        Riga = Replace(Riga, "Y=", "")
                        Riga = Replace(Riga, "Z=", "")
                        ' An arc collects its centre, radius and start angle, then is emitted at
                        ' the end-angle line as "ARCO|x,y,z|radius|start|end|layer".
                        wChiave = wCod & "|" & Replace(Trim(Riga), " ", ",")
                    End If
                    If InStr(Riga, "Raggio:") > 0 Then
                        Riga = Replace(Riga, "Raggio:", "")
                        wChiave = wChiave & "|" & Trim(Riga)
                    End If
                    If InStr(Riga, "Angolo di inizio:") > 0 Then
                        Riga = Replace(Riga, "Angolo di inizio:", "")
                        wChiave = wChiave & "|" & Trim(Riga)
                    End If
                    If InStr(Riga, "Angolo di fine:") > 0 Then
                        Riga = Replace(Riga, "Angolo di fine:", "")
                        wChiave = wChiave & "|" & Trim(Riga)
                        Me.ListBox2.Items.Add(wChiave & "|" & wLayer)
                        Riga = ""
                        wChiave = ""
                        wCod = ""
                    End If
            End Select
        Next
        ' A listing that ends on a polyline's last vertex has no later line to end it.
        If wCod = "LWPOLYLINE" And wChiave <> "" Then Me.ListBox2.Items.Add(wCod & wChiave & "|" & wLayer)
        ' Only neighbouring identical records are removed, so the same record appearing again
        ' further down is kept. Going backwards keeps the indexes still to be visited stable.
        For I As Integer = Me.ListBox2.Items.Count - 1 To 1 Step -1
            If Me.ListBox2.Items(I) = Me.ListBox2.Items(I - 1) Then
                Me.ListBox2.Items.RemoveAt(I)
            End If
        Next
        Riga = String.Join(vbCrLf, Me.ListBox2.Items.Cast(Of Object)().Select(Function(x) x.ToString()))
        ' The file is overwritten, and with ASCII encoding any non-ASCII character, such as an
        ' accented letter in text contents or a layer name, is written as "?".
        My.Computer.FileSystem.WriteAllText(CartellaOK_Geo & "\temp\Lista.TXT", Riga, False, System.Text.Encoding.ASCII)
        ' ListBox1 holds the raw lines minus the prompt lines, untrimmed and with their original
        ' labels, since the edits above only changed the local copy.
        Riga = String.Join(vbCrLf, Me.ListBox1.Items.Cast(Of Object)().Select(Function(x) x.ToString()))
        ' This is the same file read when the clipboard is empty, so a later run without clipboard
        ' text re-parses this listing; UTF-8 keeps its accented letters for that read.
        My.Computer.FileSystem.WriteAllText(CartellaOK_Geo & "\temp\DALista.TXT", Riga, False, System.Text.Encoding.UTF8)
    End Sub
End Class
