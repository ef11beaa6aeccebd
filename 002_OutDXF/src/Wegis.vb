' Converts a survey text file (.EMP) into a DXF drawing, with a rectangular frame sized to the
' matching PNG image, and optionally adds points and segments from a .DXC file. The load handler
' takes the input path from the command line and calls GeneraDXF, which does all the work in one
' pass: it parses point, polygon and distance records, then draws layers, polylines, labels and
' lines. Drawing goes through parameterless helpers, so shared variables such as NomeDelLayer,
' NomeParticella, PartX and PartY must be set before each call. Output is built line by line in
' list boxes by joining three template files and the generated vertex lists, then patching frame
' coordinates and placeholder lines. The result is written next to the input and the application
' ends.
Imports System.IO
Imports System.Math
Public Class Wegis
    ''' <summary>
    ''' Entry point: the form exists only to run one conversion, so loading it starts GeneraDXF
    ''' directly with the path given on the command line.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The path is upper-cased, so every derived path (.PNG, .EMP, .DXC, .DXF) and the image
        ' name written into the DXF are upper case too. Quotes are stripped so that a path quoted
        ' because of spaces still resolves.
        Dim RigaDiComando As String = UCase(Command()) ' prende il percorso immagine inserito
        RigaDiComando = Replace(RigaDiComando, Chr(34), "") 'toglie le virgolette
        TextBox1.Text = RigaDiComando
        ' With no argument there is nothing to convert; End terminates the whole application, not
        ' just this handler.
        If Trim(RigaDiComando) = "" Then
            MsgBox("Riga di comando!")
            End
        End If
        GeneraDXF()
    End Sub

    ''' <summary>
    ''' Runs the full conversion and finishes by calling End, so it never returns to the form.
    ''' Label1 to Label4 and several list boxes act as working storage between its stages.
    ''' </summary>
    Public Sub GeneraDXF()
        Dim Elor, k, JJ8, quanti, NumeroPunti As Long
        Dim EstremiTrovati As Integer
        Dim NomeFile As String
        Dim Minx, Miny, MaxX, MaxY As Double
        Dim ElencoComanda As List(Of String) = New List(Of String)
        Label7.Text = "Attendere. Prego ."
        Me.Refresh()
        Dim Linea1 As String
        Dim Linea2 As String
        Dim NomeFileS As String
        Dim LayerPoligono As String
        Dim Dimens As Object
        Dim A1, B1, B2, Xmod, Ymod, ELRif As Double
        Dim Elements As Object

        '################################################################

        Dim ElencoNome(30000) As String
        ' Parallel arrays for the .EMP points: one index describes one point across ElencoNome,
        ' ElencoX, ElencoY, ElencoNomeD and ElencoTipoD. NumeroPunti counts the filled slots, up
        ' to 30001.
        Dim ElencoX(30000) As Double
        Dim ElencoY(30000) As Double
        Dim ElencoNomeD(30000) As String
        Dim ElencoTipoD(30000) As String

        NomeFile = TextBox1.Text

        ' NOME IMMAGINE = .EMP:
        Dim image As System.Drawing.Image = System.Drawing.Image.FromFile(System.IO.Path.ChangeExtension(TextBox1.Text, "PNG"))
        ' The image is opened only to read its pixel size. A PNG with the same base name must
        ' exist beside the input. Width and height later scale the frame and the drawing extents.
        Label3.Text = image.Width
        Label4.Text = image.Height
        NomeFile = System.IO.Path.ChangeExtension(NomeFile, "EMP")

        ListaElle.Items.Clear()
        Misurate.Items.Clear()

        If Not System.IO.File.Exists(NomeFile) Then
            Label7.Visible = False
            MsgBox("File   " & NomeFile & "    NON esiste!")

            End
        Else
            ' The whole .EMP file is read at once. Every later pass splits this same text again.
            Linea1 = My.Computer.FileSystem.ReadAllText(NomeFile)
        End If

        '###########################################################################
        ' Legge file .EMP per cercare le coordinate
        Label7.Text = Label7.Text & "."
        Me.Refresh()
        ' Splitting on CRLF leaves an empty last element when the file ends with a line break. The
        ' loops below stop at UBound - 1 to skip it.
        Dimens = Split(Linea1, vbCrLf)
        Label7.Text = Label7.Text & "."
        Me.Refresh()

        Dim Planimetria As Integer
        ' Planimetria = 1 switches to PLANIMETRIA mode: canonical layers are skipped, polygon layers
        ' become DOCFA_POLIGONI, point names and symbols are not written, and ESTRATTO in the
        ' templates is renamed.
        If InStr(Dimens(0), "PLANIMETRIA") > 0 Then Planimetria = 1 ' è stata acquisita una PLANIMETRIA al preprocess
        ' TuttiILayer is cleared before the canonical layers are registered, so nothing carries
        ' over into this run.
        TuttiILayer = ""
        If Planimetria = 0 Then LayerCanonici() ' inserisce il Layer canonico

        ' The frame record is expected on the last text line. Field 2 goes to Label1 as the Y
        ' origin, field 3 to Label2 as the X origin, and field 4 is the scale in drawing units per
        ' pixel. Val gives 0 for non-numeric fields.
        NomeFile = Dimens(UBound(Dimens) - 1)
        If InStr(NomeFile, "INQUADRAMENTO") > 0 Then
            Dimens = Split(NomeFile, "|")
            Label1.Text = Dimens(2)
            Label2.Text = Dimens(3)
            TempScalaDXF = Val(Dimens(4))
        Else
            Label1.Text = "0"
            Label2.Text = "0"
            TempScalaDXF = 1
            MsgBox("INQUADRAMENTO ASSENTE" & vbCrLf &
                           "E' stato creato un inquadramento sull'origine degli assi.")
        End If


        '###########################################################################

        Dimens = Split(Linea1, vbCrLf)

        ListBox6.Items.Clear()

        ' Val reads only the leading number, so "8|P5|200.5|100.2" counts as type 8. Type 7 lines
        ' are polygon commands, type 8 lines are points, and "6|DISTANZA|" lines are measured
        ' pairs.
        For JJ8 = 0 To UBound(Dimens) - 1
            ' Memorizza comandi comuni:
            If Val(Dimens(JJ8)) = 7 Then
                ListBox6.Items.Add(Dimens(JJ8))
            Else
                If Val(Dimens(JJ8)) = 8 Then
                    Linea2 = Dimens(JJ8)

                    ' Padding with "|||" guarantees indexes up to 3 exist even on a short point
                    ' line, so the name and coordinate reads do not go out of range.
                    Elements = Split(Linea2 & "|||", "|")

                    ElencoNome(NumeroPunti) = Elements(1)
                    ' Point records store Y before X: field 2 is north and field 3 is east.
                    ElencoX(NumeroPunti) = Val(Elements(3))
                    ElencoY(NumeroPunti) = Val(Elements(2))


                    ' NO PERIM TAGLIATE (se contengono  %)
                    '##########################################
                    If InStr(ElencoNome(NumeroPunti), "%") <> 0 Then
                        ElencoTipoD(NumeroPunti) = "ESTRATTO_NP"
                    Else
                        ' The tests run in order and the first match wins: "%" anywhere, then "PF"
                        ' at the start, then "L" anywhere. So "PF12L" becomes ESTRATTO_PF and
                        ' "A%L" becomes ESTRATTO_NP.
                        If InStr(ElencoNome(NumeroPunti), "PF") = 1 Then
                            ElencoTipoD(NumeroPunti) = "ESTRATTO_PF"
                            ' Only PF points receive a secondary name. For other points
                            ' ElencoNomeD stays Nothing, which Trim turns into "", so the DD
                            ' labels below skip them.
                            ElencoNomeD(NumeroPunti) = Elements(5) '<NOMCOPERP>
                        Else
                            If InStr(ElencoNome(NumeroPunti), "L") <> 0 Then
                                ElencoTipoD(NumeroPunti) = "ESTRATTO_L"
                            Else
                                ElencoTipoD(NumeroPunti) = "ESTRATTO"
                            End If
                        End If
                    End If
                    NumeroPunti = NumeroPunti + 1
                    '##########################################

                Else
                    ' Only the two point names (fields 2 and 3) are kept, joined by a space. The
                    ' measured-line pass later splits them on that space.
                    If InStr(Dimens(JJ8), "6|DISTANZA|") > 0 Then
                        Elements = Split(Dimens(JJ8), "|")
                        '-----------------------------------------------------------
                        Misurate.Items.Add(Elements(2) & " " & Elements(3))
                    End If
                End If
            End If
        Next
        Label7.Text = Label7.Text & "."
        Me.Refresh()
        '##############################################
        ' Ordina i dati trovati:
        ListBox3.Items.Clear()
        NomeFileS = ""
        Linea2 = ""

        ' Merges polygon commands. A line starting "7|0|" continues the previous record, and its
        ' vertex names are spliced into it. Any other type 7 line closes the pending record into
        ' ListBox3 and becomes the new pending one.
        For k = 0 To ListBox6.Items.Count - 1
            NomeFileS = ListBox6.Items(k)

            ' Elimina le parti aggiunte in fondo all'entità quando si incollano 2 poligoni
            '----------------------------------------------------------------------------
            If Strings.Left(NomeFileS, 4) = "7|0|" Then
                ' Drops the first three characters and the last four. For "7|0|P1|P2|XXX" (13
                ' chars), Mid(s,4,6) gives "|P1|P2", which keeps its leading pipe so it joins as
                ' extra fields.
                NomeFileS = Mid(NomeFileS, 4, Len(NomeFileS) - 7)

                Dimens = Split(Linea2, "|")
                'No PERIM TAGLIATI
                If InStr(NomeFileS, "L") > 0 Then
                    ' The fragment is appended to a field near the end of the pending record:
                    ' UBound - 2 if it contains "L", otherwise UBound - 5. Join then turns the
                    ' embedded pipes into new fields before the trailing descriptors.
                    Dimens(UBound(Dimens) - 2) = Dimens(UBound(Dimens) - 2) & NomeFileS
                Else
                    Dimens(UBound(Dimens) - 5) = Dimens(UBound(Dimens) - 5) & NomeFileS
                End If
                Linea2 = Join(Dimens, "|")
                '--------------------------------------------------
            Else
                ListBox3.Items.Add(Linea2)
                Linea2 = NomeFileS ' memorizza comando successivo
            End If
        Next
        ' The last pending record has no following line to flush it, so it is added here. Index 0
        ' is the empty Linea2 pushed by the first non-continuation line.
        ListBox3.Items.Add(Linea2)
        ListBox3.Items.RemoveAt(0)

        ListaEntita.Items.Clear()
        ListaCase.Items.Clear()


        '#####################################################################################################
        ' Enter layer per estratti personalizzati e con altre caratteristiche:
        '#####################################################################################################
        If Trim(LayerAggiuntivi) <> "" Then ' <Layer Aggiuntivi> Layer INTERA per il EMD_PERSONALIZZATI.TXT

            ' LayerAggiuntivi is a comma-separated list of layer names. Blank entries from doubled
            ' or trailing commas are skipped.
            Dimens = Split(LayerAggiuntivi, ",")

            For k = 0 To UBound(Dimens)
                NomeParticella = Dimens(k)
                If Trim(NomeParticella) <> "" Then
                    ' per DXF da POLIGONI
                    '--------------------
                    If Planimetria = 1 Then
                        ' In PLANIMETRIA mode every extra entry maps to the single name POLIGONI,
                        ' so the same layer is requested once per non-blank entry.
                        NomeParticella = "POLIGONI"
                        NomeDelLayer = NomeParticella
                    Else
                        NomeDelLayer = NomeParticella
                    End If

                    ColoreLayer = "3"
                    BloccatoSiNo = "4"
                    AggiungiLayer()
                End If
            Next
        End If
        '#####################################################################################################


        ' Legge file .DXC per le offset
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim NomeFileLay As String = TextBox1.Text
        ' The .DXC path replaces whatever follows the last dot in the full path. A path with no
        ' dot becomes just "DXC".
        Dim PartiNome = Split(NomeFileLay, ".")
        PartiNome(UBound(PartiNome)) = "DXC"
        NomeFileLay = Join(PartiNome, ".")

        If File.Exists(NomeFileLay) Then
            Dim LineeLay As String

            LineeLay = My.Computer.FileSystem.ReadAllText(NomeFileLay)
            Dim DatiLay, EntitaLay, CodEntita
            DatiLay = Split(LineeLay, vbCrLf)



            ' Each .DXC line is dispatched on its first two characters. "P|" records place a
            ' labelled point, and "L|" records draw a segment.
            For k = 0 To UBound(DatiLay) - 1
                Select Case Mid(DatiLay(k), 1, 2)
                    Case "P|" ' Legge le coordinate dei vertici del poligono da tagliare PER andare a TRATTEGGIARE l'eventuale ESTRATTO selezionato.
                        '----------------------------------------------------------------------
                        EntitaLay = Split(DatiLay(k) & ",", ",") ' {0=DESCR, 1=YHOGLA, 2=XHOGLA, 3=Zquotahogla, 4=Nome layer del poligono}
                        ' Mid from position 3 strips the "P|" tag and leaves the point name.
                        NomeParticella = Mid(EntitaLay(0), 3) ' Inserisce layer per trattare l'entità 
                        PartX = Val(EntitaLay(2))
                        PartY = Val(EntitaLay(1))
                        PartZ = 0
                        NomeDelLayer = EntitaLay(4)

                        ' The name is placed with Z forced to 0. The symbol is then placed at the
                        ' same spot with the real elevation from field 3.
                        AggiungiNumeriPunti()

                        PartX = Val(EntitaLay(2))
                        PartY = Val(EntitaLay(1))
                        PartZ = Val(EntitaLay(3))
                        NomeDelLayer = EntitaLay(4)

                        AggiungiSimboliPunti()


                        ' The elevation label always has three decimals with a dot. For example,
                        ' 12.5 formats as "12.500", or "12,500" under a comma locale, which
                        ' Replace turns into "12.500".
                        NomeParticella = Replace(Format(Val(EntitaLay(3)), "#####0.000"), ",", ".") 'quota con punto

                        ' Labels stack downward from the point: the name at Y, the elevation at Y
                        ' - 0.7, and the DD text at Y - 1.4.
                        PartY = PartY - 0.7


                        NomeDelLayer = "RILIEVO_QQ"
                        AggiungiNumeriPunti()

                        If Trim(EntitaLay(5)) <> "" Then ' Layer DD
                            NomeParticella = EntitaLay(5) 'DD
                            PartY = PartY - 0.7

                            NomeDelLayer = "RILIEVO_DD"
                            AggiungiNumeriPunti()
                        End If


                    Case "L|" ' Legge le coordinate iniziale e finale del segmento del poligono
                        '--------------------------------------------------------------------

                        CodEntita = Split(DatiLay(k), ",")
                        ' A segment needs at least eight fields, because index 7 holds its layer.
                        ' Shorter lines are ignored. Start is (field 2, field 1) and end is (field
                        ' 5, field 4), again Y before X.
                        If UBound(CodEntita) > 6 Then
                            PartX = Val(CodEntita(2))
                            PartY = Val(CodEntita(1))
                            Partx2 = Val(CodEntita(5))
                            Party2 = Val(CodEntita(4))


                            NomeDelLayer = CodEntita(7)
                            AggiungiLayer()
                            ' The layer is assigned again before AggiungiLinee, so the line uses
                            ' this record's layer whatever AggiungiLayer leaves in the shared
                            ' variable.
                            NomeDelLayer = CodEntita(7)

                            AggiungiLinee()
                        End If
                End Select

            Next

            '####################################################################################################
            Label7.Text = Label7.Text & "."
            Me.Refresh()
        End If
        '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ListBox6.Items.Clear()
        ' Memorizza i VERTICI del POLIGONO da tracciare:
        '##############################################################################################
        '##############################################################################################
        For k = 0 To ListBox3.Items.Count - 1
            ' NumeroElenco counts the resolved vertices of the current polygon and indexes the
            ' Module1 arrays, so it restarts at zero for each record.
            NumeroElenco = 0
            NomeFileS = ListBox3.Items(k)

            Dimens = Split(NomeFileS, "|")
            quanti = 2
            ' Trailing fields name the polygon. For "7|1|A|B|C|RT|", UBound is 6, field 5 is "RT",
            ' and with quanti = 2 the vertices are fields 2 to 4 (A, B, C). Otherwise the name
            ' sits at UBound - 3, and quanti = 4 excludes the three fields after it.
            If Dimens(UBound(Dimens) - 1) = "RT" Or Dimens(UBound(Dimens) - 1) = "RP" Or InStr(NomeFileS, "L|") > 0 Then
                If InStr(NomeFileS, "L|") > 0 Then
                    NomeParticella = "ESTRATTO_" & Dimens(UBound(Dimens) - 1)
                Else
                    NomeParticella = Dimens(UBound(Dimens) - 1)
                End If
                quanti = 2
            Else
                NomeParticella = Dimens(UBound(Dimens) - 3)
                quanti = 4
            End If

            For Elor = 2 To UBound(Dimens) - quanti
                Linea2 = Dimens(Elor)

                ' The first point with a matching name wins. A vertex name with no matching point
                ' is silently skipped, so the polyline may have fewer vertices than the record
                ' lists.
                For JJ8 = 0 To NumeroPunti - 1
                    If ElencoNome(JJ8) = Linea2 Then
                        Module1.ElencoNome(NumeroElenco) = ElencoNome(JJ8)
                        Module1.ElencoX(NumeroElenco) = ElencoX(JJ8)
                        Module1.ElencoY(NumeroElenco) = ElencoY(JJ8)

                        NumeroElenco = NumeroElenco + 1
                        Exit For
                    End If
                Next
            Next

            ' CREA IL POLIGONO CHIUSO DI CHIUSURA INTORNO AL SINGOLO ESTRATTO
            '##############################################################
            NomeDelLayer = NomeParticella

            ' Polygons whose name contains "+" get colour 6 and thickness 5, and their vertices go
            ' to ListaCase instead of ListaEntita.
            If InStr(NomeDelLayer, "+") <> 0 Then

                ColoreLayer = "6"
                BloccatoSiNo = "4"
                SpessoreLayer = "5"


            Else
                ColoreLayer = "3"
                BloccatoSiNo = "4"
            End If

            ' In PLANIMETRIA mode all polygons share the DOCFA_POLIGONI layer, but NomeParticella
            ' keeps the original name. The "+" routing and the name label therefore still use it.
            If Planimetria = 1 Then
                NomeDelLayer = "DOCFA_POLIGONI"
                LayerPoligono = NomeDelLayer
            Else
                LayerPoligono = NomeDelLayer
            End If

            AggiungiLayer()
            ' NomeDelLayer is restored after AggiungiLayer so AggiungiPolyLine writes on the layer
            ' just registered.
            NomeDelLayer = LayerPoligono

            Label7.Text = Label7.Text & "."
            Me.Refresh()
            ' Set before AggiungiPolyLine, which takes no arguments, so the count must be in place
            ' first.
            NumeroVerticiPolilinea = NumeroElenco - 1 ' per chiusura

            AggiungiPolyLine()
            PartX = 0
            PartY = 0
            ' Each vertex is written as DXF group code 10 (X) and group code 20 (Y), one value per
            ' list line, into the list chosen by the "+" rule.
            For JJ8 = 0 To NumeroElenco - 1
                If InStr(NomeParticella, "+") > 0 Then
                    ListaCase.Items.Add("10")
                    ' Thirteen decimals keep full survey precision. The comma-to-dot Replace keeps
                    ' the DXF readable under locales that format decimals with a comma.
                    ListaCase.Items.Add(Replace(Trim(Format(Module1.ElencoX(JJ8), "######0.0000000000000")), ",", "."))
                    ListaCase.Items.Add("20")
                    ListaCase.Items.Add(Replace(Trim(Format(Module1.ElencoY(JJ8), "######0.0000000000000")), ",", "."))

                Else
                    ListaEntita.Items.Add("10")
                    ListaEntita.Items.Add(Replace(Trim(Format(Module1.ElencoX(JJ8), "######0.0000000000000")), ",", "."))
                    ListaEntita.Items.Add("20")
                    ListaEntita.Items.Add(Replace(Trim(Format(Module1.ElencoY(JJ8), "######0.0000000000000")), ",", "."))
                End If

                PartX = Module1.ElencoX(JJ8) + PartX
                PartY = Module1.ElencoY(JJ8) + PartY
            Next JJ8

            ' The name anchor is the vertex average shifted by -1 on both axes. For the square
            ' (0,0), (10,0), (10,10), (0,10), the sums are 20 and 20, giving (5,5) and then (4,4).
            ' With no vertices this divides by zero and gives NaN, which the guard below prevents
            ' from being used.
            PartX = (PartX / NumeroElenco) - 1
            PartY = (PartY / NumeroElenco) - 1
            ' A polygon none of whose vertices was found has no place for its name.
            If NumeroElenco > 0 Then AggiungiNomeParticella()
        Next k
        Label7.Text = Label7.Text & "."
        Me.Refresh()



        'aggiunge le quote:
        Label7.Text = Label7.Text & "."
        Me.Refresh()

        Label7.Text = Label7.Text & "."
        Me.Refresh()

        '###################################################
        If Planimetria = 0 Then ' non importa Nome PT ed elevazione

            ' Each point gets its name on the layer chosen by its type, so ESTRATTO, ESTRATTO_L,
            ' ESTRATTO_PF and ESTRATTO_NP can be toggled separately in the DXF.
            For k = 0 To NumeroPunti - 1
                PartX = ElencoX(k)
                PartY = ElencoY(k)
                NomeParticella = ElencoNome(k) ' per aggiungere nomi punti

                PartD = ElencoNomeD(k)
                NomeDelLayer = ElencoTipoD(k)
                AggiungiNumeriPunti() 'per nome punto sotto visto
            Next

            '##################################################################
            ' Se "DD = .......", aggiunge nome sotto al Vertice:
            '##################################################################
            For k = 0 To NumeroPunti - 1
                ' The secondary name sits 2 units below the point on ESTRATTO_DD. Only PF points
                ' can have one.
                PartX = ElencoX(k)
                PartY = ElencoY(k) - 2

                If Trim(ElencoNomeD(k)) <> "" Then
                    NomeParticella = ElencoNomeD(k)
                    NomeDelLayer = "ESTRATTO_DD"
                    AggiungiNumeriPunti()
                End If
            Next
            '##################################################################
            For k = 0 To NumeroPunti - 1
                ' Symbols are placed after all labels, using the same position, type layer and
                ' PartD as the name pass.
                PartX = ElencoX(k)
                PartY = ElencoY(k)
                PartD = ElencoNomeD(k)
                NomeDelLayer = ElencoTipoD(k)

                AggiungiSimboliPunti()
            Next
        End If
        '###################################################
        '###################################################

        Label7.Text = Label7.Text & "."
        Me.Refresh()
        ' SE DUE COORDINATE IDENTICHE ELIMINA LA RIGA DELL'ELENCO:

        For k = Misurate.Items.Count - 1 To 1 Step -1
            If Misurate.Items(k) = Misurate.Items(k - 1) Then
                Misurate.Items.RemoveAt(k)
            End If
        Next

        Label7.Text = Label7.Text & "."
        Me.Refresh()

        NumeroElenco = 0
        EstremiTrovati = 0
        ' Each measured pair becomes a line between its two named points. PartX and PartY take the
        ' first endpoint, and Partx2 and Party2 take the second.
        For k = 0 To Misurate.Items.Count - 1
            NumeroElenco = 0
            NomeFileS = Misurate.Items(k)

            Dimens = Split(NomeFileS, " ")
            For JJ8 = 0 To NumeroPunti - 1
                If ElencoNome(JJ8) = Dimens(0) Then

                    PartX = ElencoX(JJ8)
                    PartY = ElencoY(JJ8)
                    EstremiTrovati = 1
                    Exit For
                End If
            Next

            ' The second search adds 1 only on a match. A pair whose first name is missing also
            ' ends at 1, so one found endpoint is never enough.
            For JJ8 = 0 To NumeroPunti - 1
                If ElencoNome(JJ8) = Dimens(1) Then
                    Partx2 = ElencoX(JJ8)
                    Party2 = ElencoY(JJ8)
                    EstremiTrovati = EstremiTrovati + 1
                    Exit For
                End If
            Next
            ' EstremiTrovati reaches 2 only when both endpoint names were found; otherwise nothing is
            ' drawn.
            If EstremiTrovati = 2 Then
                'temporaneamente lo fa solo quando il segmento è contraddistinto da un nome:

                If InStr(NomeFileS, "=") > 0 Then
                    ' Pairs whose text contains "=" go to RILIEVO_MI when both names contain "PF",
                    ' and to RILIEVO_SC otherwise. Pairs without "=" go to ESTRATTO_MI.
                    If InStr(Dimens(0), "PF") > 0 And InStr(Dimens(1), "PF") > 0 Then
                        NomeDelLayer = "RILIEVO_MI"
                    Else
                        NomeDelLayer = "RILIEVO_SC"
                    End If
                Else
                    NomeDelLayer = "ESTRATTO_MI"
                End If
                AggiungiLinee()

            End If

            ' The counter is cleared per pair so a match from the previous pair cannot count here.
            EstremiTrovati = 0
        Next

        Label7.Text = Label7.Text & "."
        Me.Refresh()
        ListBox1.Items.Clear()
        ' The DXF is assembled in file order: template 1, ListaLayer, template 2, ListaCase,
        ' ListaEntita, then template 3. In PLANIMETRIA mode "ESTRATTO" is renamed in the first two
        ' templates only.
        Linea1 = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\OK_GeoMappa1.DXF")
        If Planimetria = 1 Then Linea1 = Replace(Linea1, "ESTRATTO", "PLANIMETRIA")
        Dimens = Split(Linea1, vbCrLf)

        ' The last split element is dropped, so each template must end with a line break or its
        ' final line is lost.
        For k = 0 To UBound(Dimens) - 1
            ListBox1.Items.Add(Dimens(k))
        Next
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ' Aggiunge i Layer inseriti
        For k = 0 To ListaLayer.Items.Count - 1
            ' ListaLayer entries are copied verbatim between the first two templates.
            NomeFileS = ListaLayer.Items(k)
            ListBox1.Items.Add(NomeFileS)
        Next
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Label7.Text = Label7.Text & "."
        Me.Refresh()
        Linea1 = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\OK_GeoMappa2.DXF")
        If Planimetria = 1 Then Linea1 = Replace(Linea1, "ESTRATTO", "PLANIMETRIA")
        Dimens = Split(Linea1, vbCrLf)

        For k = 0 To UBound(Dimens) - 1
            ListBox1.Items.Add(Dimens(k))
        Next

        ' ###########################################################################
        ' Aggiunge questi Layers:
        For k = 0 To ListaCase.Items.Count - 1
            ' ListaCase vertices ("+" polygons) are written before ListaEntita vertices. Both come
            ' after the second template.
            NomeFileS = ListaCase.Items(k)
            ListBox1.Items.Add(NomeFileS)
        Next

        For k = 0 To ListaEntita.Items.Count - 1
            NomeFileS = ListaEntita.Items(k)
            ListBox1.Items.Add(NomeFileS)
        Next

        '###############
        '###############
        Linea1 = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\OK_GeoMappa3.DXF")
        ' The third template is copied as is, without the PLANIMETRIA rename.
        Dimens = Split(Linea1, vbCrLf)
        Label7.Text = Label7.Text & "."
        Me.Refresh()

        For k = 0 To UBound(Dimens) - 1
            ListBox1.Items.Add(Dimens(k))
        Next


        Label7.Text = Label7.Text & "."
        Me.Refresh()

        ' Finds the frame entity: a line "INQUADRAMENTO" followed by "100". With no Exit For, the
        ' last match is used.
        For k = 1 To ListBox1.Items.Count - 2
            If ListBox1.Items(k) = "INQUADRAMENTO" And ListBox1.Items(k + 1) = "100" Then
                JJ8 = k
            End If
        Next
        A1 = Val(Label3.Text) ' x
        B1 = Val(Label4.Text) ' y
        ' The frame's five vertex values sit at even offsets 10 to 28 from the match. Together
        ' they form a closed rectangle from the origin (Label2, Label1) that is W*s wide and H*s
        ' down. With origin (1000,2000), an 800x600 image and scale 0.5, the corners are
        ' (1000,2000), (1400,2000), (1400,1700), (1000,1700) and back to (1000,2000).
        ListBox1.Items(JJ8 + 10) = Label2.Text ' X zero x inquadramento 'NON REGGE SE L'INQUADRAMENTO E' APPUNTITO IN ANGOLO BASSO Sx.
        ListBox1.Items(JJ8 + 12) = Label1.Text ' Y zero y inquadramento
        ListBox1.Items(JJ8 + 14) = Replace(Trim(Format(A1 * TempScalaDXF + Val(Label2.Text), "######0.000000")), ",", ".") ' inquadramento, x top sx + larghezza immagine
        ListBox1.Items(JJ8 + 16) = Label1.Text ' quota Y della precedente
        ListBox1.Items(JJ8 + 18) = Replace(Trim(Format(A1 * TempScalaDXF + Val(Label2.Text), "######0.000000")), ",", ".") ' inquadramento, x top sx + larghezza immagine
        ListBox1.Items(JJ8 + 20) = Replace(Trim(Format((-B1 * TempScalaDXF + Val(Label1.Text)), "######0.000000")), ",", ".")  'inquadramento
        ListBox1.Items(JJ8 + 22) = Label2.Text ' X zero x inquadramento 'NON REGGE SE L'INQUADRAMENTO E' APPUNTITO IN ANGOLO BASSO Sx.
        ListBox1.Items(JJ8 + 24) = Replace(Trim(Format((-B1 * TempScalaDXF + Val(Label1.Text)), "######0.000000")), ",", ".")  'inquadramento
        ListBox1.Items(JJ8 + 26) = Label2.Text ' X zero x inquadramento 'NON REGGE SE L'INQUADRAMENTO E' APPUNTITO IN ANGOLO BASSO Sx.
        ListBox1.Items(JJ8 + 28) = Label1.Text ' Y zero y inquadramento


        ' VARIABILI per calcolare l'EXT del DXF, nl caso la versione sia ECW. 
        Dim NomeFileDXF As String = System.IO.Path.ChangeExtension(TextBox1.Text, ".DXF") 'sostituisce estensione DXF
        ' The image name is the file name up to its first dot. For example, "C:\A\MAP.V2.PNG"
        ' gives "MAP".
        Dimens = Split(TextBox1.Text, "\")
        NomeFileS = Dimens(UBound(Dimens))
        Dimens = Split(NomeFileS, ".")
        NomeFileS = Dimens(0)


        ' The extents match the frame rectangle. With the example above, min is (1000,1700), max
        ' is (1400,2000), and the centre is (1200,1850).
        Minx = Val(Label2.Text)
        MaxY = Val(Label1.Text)
        MaxX = Val(Label2.Text) + Val(Label3.Text) * TempScalaDXF
        Miny = Val(Label1.Text) + Val(Label4.Text) * TempScalaDXF * -1
        Xmod = (Minx + MaxX) / 2 ' centro x
        Ymod = (Miny + MaxY) / 2 ' centro y
        ELRif = Val(Label2.Text)
        ' The image insertion point is the frame's bottom-left corner, (X origin, Y origin - H*s),
        ' which is (1000,1700) in the example.
        B2 = Val(Label1.Text) + Val(Label4.Text) * -1 * TempScalaDXF

        ' Each template line containing a quoted marker such as 'CENTROX is replaced entirely by
        ' its value, not just the marker text.
        For k = 0 To ListBox1.Items.Count - 1
            If InStr(ListBox1.Items(k), "'NOME IMMAGINE") > 0 Then ListBox1.Items(k) = NomeFileS
            If InStr(ListBox1.Items(k), "'INDIRIZZO IMMAGINE") > 0 Then ListBox1.Items(k) = System.IO.Path.ChangeExtension(TextBox1.Text, "PNG")
            If InStr(ListBox1.Items(k), "'EST INSERIMENTO") > 0 Then ListBox1.Items(k) = Trim(Replace(Format(ELRif, "#######0.000000"), ",", "."))
            If InStr(ListBox1.Items(k), "'NORD INSERIMENTO") > 0 Then ListBox1.Items(k) = Trim(Replace(Format(B2, "#######0.000000"), ",", "."))
            ' Str always uses a dot and adds a leading space for non-negative values, so a scale
            ' of 0.5 is written as " .5".
            If InStr(ListBox1.Items(k), "'SCALADXF") > 0 Then ListBox1.Items(k) = Str(TempScalaDXF)
            If InStr(ListBox1.Items(k), "'DIMENSIONE X") > 0 Then ListBox1.Items(k) = Label3.Text
            If InStr(ListBox1.Items(k), "'DIMENSIONE Y") > 0 Then ListBox1.Items(k) = Label4.Text
            If InStr(ListBox1.Items(k), "'CENTROX") > 0 Then ListBox1.Items(k) = Trim(Replace(Format(Xmod, "#######0.000000"), ",", "."))
            If InStr(ListBox1.Items(k), "'CENTROY") > 0 Then ListBox1.Items(k) = Trim(Replace(Format(Ymod, "#######0.000000"), ",", "."))
            If InStr(ListBox1.Items(k), "'EXTMINX") > 0 Then ListBox1.Items(k) = Trim(Replace(Format(Minx, "#######0.000000"), ",", "."))
            If InStr(ListBox1.Items(k), "'EXTMINY") > 0 Then ListBox1.Items(k) = Trim(Replace(Format(Miny, "#######0.000000"), ",", "."))
            If InStr(ListBox1.Items(k), "'EXTMAXX") > 0 Then ListBox1.Items(k) = Trim(Replace(Format(MaxX, "#######0.000000"), ",", "."))
            If InStr(ListBox1.Items(k), "'EXTMAXY") > 0 Then ListBox1.Items(k) = Trim(Replace(Format(MaxY, "#######0.000000"), ",", "."))
        Next

        '###########################################
        ' SCRIVE IL FILE
        '--------------------------------------------------

        Label7.Text = Label7.Text & "."
        Me.Refresh()
        ' The output overwrites any existing .DXF. ASCII encoding turns any non-ASCII character
        ' into "?".
        Dim objWriter As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(NomeFileDXF, False, System.Text.Encoding.ASCII)
        For k = 0 To ListBox1.Items.Count - 1
            objWriter.WriteLine(ListBox1.Items(k))
        Next
        objWriter.Close()
        Label7.Text = Label7.Text & "."
        Me.Refresh()

        ListBox1.Items.Clear()

        NomeFileDXF = UCase(NomeFileDXF)
        If MsgBox("Creato il file :" & vbCrLf & vbCrLf & NomeFileDXF & vbCrLf & vbCrLf & "Aprire il file DXF?", vbYesNo) = vbYes Then
            ' Any error from opening the file is ignored, and execution reaches End either way.
            On Error Resume Next

            ' The path is handed to Process.Start to open the new DXF with whatever program the
            ' system associates with it.
            Call Process.Start(NomeFileDXF)
        End If

        End
    End Sub

End Class
