''' <summary>
''' Builds DXF output as flat runs of group-code and value strings appended to list boxes on the
''' Wegis form: layer table records go to ListaLayer, and TEXT, LINE, POINT and LWPOLYLINE entities
''' go to ListaEntita or ListaCase. Callers pass data through module-level fields: they set
''' NomeDelLayer, NomeParticella, PartX/PartY and, where needed, Partx2/Party2, ColoreLayer or
''' BloccatoSiNo, then call a routine that fills a shared buffer (TabLayer, NomePart or PolyLine)
''' and copies it out entry by entry. Every record written takes the next hex handle from
''' IncrementaCodice5, so handles keep increasing for the module's lifetime. AggiungiLayer resets
''' its inputs after writing, so the layer name has to be set again before the next call that reads
''' it. LayerCanonici uses AggiungiLayer to emit the standard layer set in a fixed order.
''' </summary>
Module Module1
    '-------------------------------------------------------------------------
    '                AGGIUNGO UN LAYER
    '-------------------------------------------------------------------------
    Public TuttiILayer As String = vbCrLf
    ''' <summary>
    ''' Compared numerically in AggiungiLayer: any value equal to 4 writes lock flag 4, and any
    ''' other value writes 0, unless the layer name selects a flag of its own.
    ''' </summary>
    Public BloccatoSiNo As String = "4"
    Public ColoreLayer As String = "1"
    Public SpessoreLayer As String = "0"
    Sub AggiungiLayer()
        ' Names "0" (spaces trimmed) and the reset sentinel "PIPPO" write nothing, so a second
        ' call made without a new name is ignored.
        If Trim(NomeDelLayer) = "0" Then Exit Sub
        If NomeDelLayer = "PIPPO" Then Exit Sub
        '-------Se già inserito il layer esco
        If InStr(TuttiILayer, vbCrLf & NomeDelLayer & vbCrLf) > 0 Then Exit Sub
        TuttiILayer = TuttiILayer & NomeDelLayer & vbCrLf
        ' The handle is only taken once the name is known to be new, so skipped layers leave no
        ' gaps in the handle sequence.
        IncrementaCodice5()
        TabLayer(0) = "0"
        TabLayer(1) = "LAYER"
        TabLayer(2) = "5"
        TabLayer(3) = EsaCodice5
        ' The owner value under code 330 is the fixed string "2", not a handle from the counter.
        TabLayer(4) = "330"
        TabLayer(5) = "2"
        TabLayer(6) = "100"
        TabLayer(7) = "AcDbSymbolTableRecord"
        TabLayer(8) = "100"
        TabLayer(9) = "AcDbLayerTableRecord"
        TabLayer(10) = "2"
        TabLayer(11) = NomeDelLayer
        TabLayer(12) = "70"
        ' The lock flag comes from BloccatoSiNo here, but the Select below can still replace it
        ' depending on the name.
        If BloccatoSiNo = 4 Then
            TabLayer(13) = "4"  'bloccato
        Else
            TabLayer(13) = "0"  'sbloccato
        End If
        '-------Colore del layer
        TabLayer(14) = "62"
        TabLayer(15) = ColoreLayer
        '-------Tipo di linea
        TabLayer(16) = "6"
        TabLayer(17) = "Continuous"
        ' The name picks the linetype and may force the flag: RILIEVO_SC with BloccatoSiNo "4"
        ' still gets ACAD_ISO02W100 and flag 0, and ESTRATTO_NP gets ACAD_ISO07W100 and flag 4
        ' whatever was passed in. Select Case runs only the first Case that matches.
        Select Case NomeDelLayer
            Case "RILIEVO_SC", "RILIEVO_MI", "RILIEVO_SP"
                TabLayer(17) = "ACAD_ISO02W100"
                TabLayer(13) = "0"
            Case "RILIEVO_NT", "RILIEVO_RT", "NT", "VT", "RT"
                TabLayer(17) = "ACAD_ISO03W100"
                TabLayer(13) = "0"
            Case "RILIEVO_NP", "RILIEVO_RP", "NP", "VP", "RP"
                TabLayer(17) = "ACAD_ISO07W100"
                TabLayer(13) = "0"
            ' RILIEVO_RT and RILIEVO_RP already match earlier Cases, so RILIEVO_RC is the only
            ' name that takes this branch.
            Case "RILIEVO_RC", "RILIEVO_RT", "RILIEVO_RP"
                TabLayer(13) = "0"
            Case "ESTRATTO", "ESTRATTO_IP"
                TabLayer(13) = "4"
            Case "ESTRATTO_MI", "ESTRATTO_SC"
                TabLayer(17) = "ACAD_ISO02W100"
                TabLayer(13) = "4"
            Case "ESTRATTO_RT", "ESTRATTO_NT", "ESTRATTO_LT"
                TabLayer(17) = "ACAD_ISO03W100"
                TabLayer(13) = "4"
            Case "ESTRATTO_RP", "ESTRATTO_NP"
                TabLayer(17) = "ACAD_ISO07W100"
                TabLayer(13) = "4"
            ' Names not listed here keep the flag chosen from BloccatoSiNo above.
            Case Else
                TabLayer(17) = "Continuous"
        End Select
        '       (0=DEFAULT)  SPESSORE DEL DISEGNO
        SpessoreLayer = "0"
        TabLayer(18) = "39"
        TabLayer(19) = SpessoreLayer
        ' Codes 370 and 390 get the same fixed values, -3 and F, for every layer.
        TabLayer(20) = "370"
        TabLayer(21) = "-3"
        TabLayer(22) = "390"
        TabLayer(23) = "F"
        ' Indices 0 to 23 give 24 strings, i.e. 12 code/value pairs in order, so each code stays
        ' directly ahead of its value in ListaLayer.
        For ric As Long = 0 To 23
            Wegis.ListaLayer.Items.Add(TabLayer(ric))
        Next
        ' After the record is written the inputs go back to defaults: colour 15 (not the initial
        ' 1) and lock 4. NomeDelLayer becomes the "PIPPO" sentinel, which the entity routines also
        ' read, so callers must set a real layer name again.
        SpessoreLayer = "0"
        BloccatoSiNo = "4"
        ColoreLayer = "15"
        NomeDelLayer = "PIPPO"
    End Sub
    '-------------------------------------------------------------------------
    '                 ISPOSIZIONE CANONICA
    '-------------------------------------------------------------------------
    Sub LayerCanonici()
        ' The layer list box is emptied first, then refilled in exactly the order of the calls
        ' below.
        Wegis.ListaLayer.Items.Clear()
        ' Each block sets name, colour and lock flag and then calls AggiungiLayer, because
        ' AggiungiLayer resets all three after every record.
        NomeDelLayer = "ESTRATTO_MI"
        ColoreLayer = "8"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_L"
        ColoreLayer = "7"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_LT"
        ColoreLayer = "7"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_LS"
        ColoreLayer = "7"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_IP"
        ColoreLayer = "3"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_IF"
        ColoreLayer = "6"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_PF"
        ColoreLayer = "8"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_DD"
        ColoreLayer = "8"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_SF"
        ColoreLayer = "8"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_NP"
        ColoreLayer = "8"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_NT"
        ColoreLayer = "7"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_SP"
        ColoreLayer = "8"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_TO"
        ColoreLayer = "8"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_S"
        ColoreLayer = "8"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO_T"
        ColoreLayer = "8"
        BloccatoSiNo = "4"
        AggiungiLayer()
        NomeDelLayer = "ESTRATTO"
        ColoreLayer = "8"
        BloccatoSiNo = "4"
        AggiungiLayer()
        '-------------------------------------------------------------------------
        '                 FINE IN ORDINE STANDARD
        '-------------------------------------------------------------------------
        '=========================================================================
        '-------------------------------------------------------------------------
        '                  LAYER IN ORDINE VIRTUALE
        '-------------------------------------------------------------------------
        NomeDelLayer = "RILIEVO_NP"
        ' This group passes lock flag 0. Names with no Case of their own in AggiungiLayer, such as
        ' RC or VC, keep that 0.
        ColoreLayer = "7"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "RILIEVO_RP"
        ColoreLayer = "1"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "RILIEVO_SP"
        ColoreLayer = "1"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "RILIEVO_SC"
        ColoreLayer = "40"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "RILIEVO_MI"
        ColoreLayer = "1"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "RILIEVO_PF"
        ColoreLayer = "1"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "RILIEVO_SF"
        ColoreLayer = "6"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "RILIEVO_RC"
        ColoreLayer = "1"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "RILIEVO_RT"
        ColoreLayer = "1"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "RILIEVO_NC"
        ColoreLayer = "7"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "RILIEVO_NT"
        ColoreLayer = "7"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "RC"
        ColoreLayer = "1"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "RT"
        ColoreLayer = "21"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "RP"
        ColoreLayer = "31"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "NC"
        ColoreLayer = "20"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "NT"
        ColoreLayer = "1"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "NP"
        ColoreLayer = "1"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "VC"
        ColoreLayer = "1"
        BloccatoSiNo = "0"
        AggiungiLayer()
        NomeDelLayer = "VP"
        ColoreLayer = "3"
        BloccatoSiNo = "0"
        AggiungiLayer()
        ' VP was already added just above, so the duplicate check in AggiungiLayer skips this call
        ' and VP keeps colour 3.
        NomeDelLayer = "VP"
        ColoreLayer = "6"
        BloccatoSiNo = "0"
        AggiungiLayer()
    End Sub
    '-------------------------------------------------------------------------
    '                 INCREMENTO CODICI
    '-------------------------------------------------------------------------
    Public Codice5 As Long = &HBD
    ''' <summary>
    ''' The value shown is a string with no number in it. Strings in this file stand as they are.
    ''' </summary>
    Public EsaCodice5 As String
    ''' <summary>
    ''' Hex gives uppercase digits with no prefix. Starting from &amp;HBD (189), the first call
    ''' gives 190 and EsaCodice5 "BE", the next "BF", then "C0". The counter is never reset in this
    ''' module.
    ''' </summary>
    Sub IncrementaCodice5()
        Codice5 = Codice5 + 1
        EsaCodice5 = Hex(Codice5)
    End Sub
    '-------------------------------------------------------------------------
    '                  INVIO IN PILA I DATI DI PUNTO
    '-------------------------------------------------------------------------
    Public PartX, PartY, PartZ As Double, PartD As String, NomeDelLayer As String
    Public LayerAggiuntivi As String
    ''' <summary>
    ''' Writes a TEXT entity on NomeDelLayer at PartX, PartY whose text is NomeParticella. Nothing
    ''' is written when NomeParticella is "POLIGONI".
    ''' </summary>
    Sub AggiungiNumeriPunti()
        If NomeParticella = "POLIGONI" Then Exit Sub
        IncrementaCodice5()
        NomePart(0) = "0"
        NomePart(1) = "TEXT"
        NomePart(2) = "5"
        NomePart(3) = EsaCodice5
        NomePart(4) = "330"
        NomePart(5) = "1F"
        NomePart(6) = "100"
        NomePart(7) = "AcDbEntity"
        NomePart(8) = "8"
        NomePart(9) = NomeDelLayer
        NomePart(10) = "62"
        NomePart(11) = "256"
        NomePart(12) = "100"
        NomePart(13) = "AcDbText"
        NomePart(14) = "10"
        ' The fixed 13-decimal format is followed by replacing commas with dots, so a locale that
        ' uses a decimal comma still gives a dot: 1234,5 becomes "1234.5000000000000". The format
        ' has no grouping separator, so the decimal comma is the only comma that can appear.
        NomePart(15) = Replace(Trim(Format(PartX, "######0.0000000000000")), ",", ".")
        NomePart(16) = "20"
        NomePart(17) = Replace(Trim(Format(PartY, "######0.0000000000000")), ",", ".")
        NomePart(18) = "30"
        NomePart(19) = "0.0"
        NomePart(20) = "40"
        ' Only names that start with "PF" get height 2. The "%", "L" and default branches all give
        ' 1.
        If Right(NomeParticella, 1) = "%" Then
            NomePart(21) = "1"
        ElseIf Mid(NomeParticella, 1, 2) = "PF" Then
            NomePart(21) = "2"
        ElseIf Right(NomeParticella, 1) = "L" Then
            NomePart(21) = "1"
        Else
            NomePart(21) = "1"
        End If
        ' The layer check comes after the name check, so it wins: "PF7" on RILIEVO_DD gets height
        ' 0.5, not 2.
        If NomeDelLayer = "ESTRATTO_DD" Then
            NomePart(21) = "1"
        ElseIf NomeDelLayer = "RILIEVO_QQ" Or NomeDelLayer = "RILIEVO_DD" Then
            NomePart(21) = "0.5"
        End If
        NomePart(22) = "1"
        NomePart(23) = NomeParticella
        NomePart(24) = "100"
        NomePart(25) = "AcDbText"
        ' Indices 0 to 25 write 26 strings, 13 code/value pairs, to ListaEntita.
        For ric As Long = 0 To 25
            Wegis.ListaEntita.Items.Add(NomePart(ric))
        Next
    End Sub
    '-------------------------------------------------------------------------
    '                 POLYLINE DI POLIGONI O LINEA IN GENERE
    '-------------------------------------------------------------------------
    Public NumeroVerticiPolilinea As Integer
    Public NomeParticella As String = "|"
    ''' <summary>
    ''' Writes only the LWPOLYLINE header: handle, layer, the vertex count under code 90, flag 0 and
    ''' constant width 0.0. It holds no vertex coordinates.
    ''' </summary>
    Sub AggiungiPolyLine()
        IncrementaCodice5()
        PolyLine(0) = "0"
        PolyLine(1) = "LWPOLYLINE"
        PolyLine(2) = "5"
        PolyLine(3) = EsaCodice5
        PolyLine(4) = "330"
        PolyLine(5) = "1F"
        PolyLine(6) = "100"
        PolyLine(7) = "AcDbEntity"
        PolyLine(8) = "8"
        PolyLine(9) = NomeDelLayer
        PolyLine(10) = "100"
        PolyLine(11) = "AcDbPolyline"
        PolyLine(12) = "90"
        ' Str puts a leading space before non-negative numbers, so 5 vertices are written as " 5".
        PolyLine(13) = Str(NumeroVerticiPolilinea)
        PolyLine(14) = "70"
        PolyLine(15) = "   0"
        PolyLine(16) = "43"
        PolyLine(17) = "0.0"
        For ric As Long = 0 To 17
            ' NomeParticella does not change inside the loop, so all 18 strings go to the same
            ' list: ListaCase when the name contains "+", ListaEntita otherwise.
            If InStr(NomeParticella, "+") > 0 Then
                Wegis.ListaCase.Items.Add(PolyLine(ric))
            Else
                Wegis.ListaEntita.Items.Add(PolyLine(ric))
            End If
        Next
    End Sub
    '-------------------------------------------------------------------------
    '                 LINEE IN GENERE
    '-------------------------------------------------------------------------
    Public Partx2, Party2 As Double
    ''' <summary>
    ''' Writes a LINE from PartX, PartY to Partx2, Party2 with z 0 at both ends. An empty layer name
    ''' is replaced by "LINEE", and that replacement stays in NomeDelLayer after the call.
    ''' </summary>
    Sub AggiungiLinee()
        IncrementaCodice5()
        If NomeDelLayer = "" Then NomeDelLayer = "LINEE"
        NomePart(0) = "0"
        NomePart(1) = "LINE"
        NomePart(2) = "5"
        NomePart(3) = EsaCodice5
        NomePart(4) = "330"
        NomePart(5) = "1F"
        NomePart(6) = "100"
        NomePart(7) = "AcDbEntity"
        NomePart(8) = "8"
        NomePart(9) = NomeDelLayer
        NomePart(10) = " 48"
        ' Code 48 (linetype scale) follows the layer family: 0.01 for the RT/NT/VT/LT group, .1
        ' for the RP/NP/VP/LP group, 1 for everything else.
        Select Case NomeDelLayer
            Case "RILIEVO_NT", "RILIEVO_RT", "NT", "VT", "RT", "ESTRATTO_RT", "ESTRATTO_NT", "ESTRATTO_LT"
                NomePart(11) = "0.01"
            Case "RILIEVO_NP", "RILIEVO_RP", "NP", "VP", "RP", "ESTRATTO_RP", "ESTRATTO_NP", "ESTRATTO_LP"
                NomePart(11) = ".1"
            Case Else
                NomePart(11) = "1"
        End Select
        NomePart(12) = "100"
        NomePart(13) = "AcDbLine"
        NomePart(14) = "39"
        NomePart(15) = "1.0"
        NomePart(16) = "10"
        NomePart(17) = Replace(Trim(Format(PartX, "######0.0000000000000")), ",", ".")
        NomePart(18) = "20"
        NomePart(19) = Replace(Trim(Format(PartY, "######0.0000000000000")), ",", ".")
        NomePart(20) = "30"
        NomePart(21) = "0.0"
        NomePart(22) = "11"
        NomePart(23) = Replace(Trim(Format(Partx2, "######0.0000000000000")), ",", ".")
        NomePart(24) = "21"
        NomePart(25) = Replace(Trim(Format(Party2, "######0.0000000000000")), ",", ".")
        NomePart(26) = "31"
        NomePart(27) = "0.0"
        ' Indices 0 to 27 write 28 strings, the largest record that uses NomePart.
        For ric As Long = 0 To 27
            Wegis.ListaEntita.Items.Add(NomePart(ric))
        Next
    End Sub

    '-------------------------------------------------------------------------
    '                 SIMBOLI DEI PUNTI
    '-------------------------------------------------------------------------
    Sub AggiungiSimboliPunti()
        ' Writes a POINT at PartX, PartY. Five source layers are mapped to their symbol layers,
        ' e.g. RILIEVO_NP goes to RILIEVO_SP.
        IncrementaCodice5()
        NomePart(0) = "0"
        NomePart(1) = "POINT"
        NomePart(2) = "5"
        NomePart(3) = EsaCodice5
        NomePart(4) = "330"
        NomePart(5) = "1F"
        NomePart(6) = "100"
        NomePart(7) = "AcDbEntity"
        NomePart(8) = "8"
        ' For any other layer name, NomePart(9) is not assigned here and keeps whatever the last
        ' routine that filled NomePart left in it.
        Select Case NomeDelLayer
            Case "ESTRATTO_L"
                NomePart(9) = "ESTRATTO_LS" 'LISCIATO
            Case "ESTRATTO_NP"
                NomePart(9) = "ESTRATTO_SP" 'SIMBOLO PUNTO
            Case "ESTRATTO_PF"
                NomePart(9) = "ESTRATTO_SF" 'SIMBOLO FITTIZIO
            Case "RILIEVO_NP"
                NomePart(9) = "RILIEVO_SP" 'SIMBOLO PUNTO
            Case "RILIEVO_PF"
                NomePart(9) = "RILIEVO_SF" 'SIMBOLO FITTIZIO
        End Select
        NomePart(10) = "62"
        NomePart(11) = "256"
        NomePart(12) = "100"
        NomePart(13) = "AcDbPoint"
        NomePart(14) = "10"
        NomePart(15) = Replace(Trim(Format(PartX, "######0.0000000000000")), ",", ".")
        NomePart(16) = "20"
        NomePart(17) = Replace(Trim(Format(PartY, "######0.0000000000000")), ",", ".")
        NomePart(18) = "30"
        NomePart(19) = "0"
        For ric As Long = 0 To 19
            Wegis.ListaEntita.Items.Add(NomePart(ric))
        Next
    End Sub
    '-------------------------------------------------------------------------
    '                AGGIUNGO NOME DI PARTICELLA CAPITOLO SU
    '-------------------------------------------------------------------------
    Sub AggiungiNomeParticella()
        ' Nothing is written for "0", "POLIGONI" or the six ESTRATTO_N?/R? names listed below, and
        ' those cases use up no handle.
        If NomeParticella = "0" Then Exit Sub
        If NomeParticella = "POLIGONI" Then Exit Sub
        If NomeParticella = "ESTRATTO_NP" Then Exit Sub
        If NomeParticella = "ESTRATTO_NC" Then Exit Sub
        If NomeParticella = "ESTRATTO_NT" Then Exit Sub
        If NomeParticella = "ESTRATTO_RP" Then Exit Sub
        If NomeParticella = "ESTRATTO_RC" Then Exit Sub
        If NomeParticella = "ESTRATTO_RT" Then Exit Sub
        IncrementaCodice5()
        NomePart(0) = "0"
        NomePart(1) = "TEXT"
        NomePart(2) = "5"
        NomePart(3) = EsaCodice5
        NomePart(4) = "330"
        NomePart(5) = "1F"
        NomePart(6) = "100"
        NomePart(7) = "AcDbEntity"
        NomePart(8) = "8"
        ' Names containing "+" go on ESTRATTO_IF with height 0.50. All others go on ESTRATTO_IP
        ' with height 1.00, so "123+4" is written at half size.
        If InStr(NomeParticella, "+") > 0 Then
            NomePart(9) = "ESTRATTO_IF"
        Else
            NomePart(9) = "ESTRATTO_IP"
        End If
        NomePart(10) = "62"
        NomePart(11) = "256"
        NomePart(12) = "100"
        NomePart(13) = "AcDbText"
        NomePart(14) = "10"
        NomePart(15) = Replace(Trim(Format(PartX, "######0.0000000000000")), ",", ".")
        NomePart(16) = "20"
        NomePart(17) = Replace(Trim(Format(PartY, "######0.0000000000000")), ",", ".")
        NomePart(18) = "30"
        NomePart(19) = "0.0"
        NomePart(20) = "40"
        '-------------------------------------------------------------------------
        '                INZIO NUMERI CASE
        '-------------------------------------------------------------------------
        If InStr(NomeParticella, "+") > 0 Then
            NomePart(21) = "0.50"
        Else
            NomePart(21) = "1.00"
        End If
        NomePart(22) = "1"
        NomePart(23) = NomeParticella
        NomePart(24) = "100"
        NomePart(25) = "AcDbText"
        For ric As Long = 0 To 25
            Wegis.ListaEntita.Items.Add(NomePart(ric))
        Next
    End Sub
    '-------------------------------------------------------------------------
    '                DICHIARAZIONE TABELLE E VARIABILI
    '-------------------------------------------------------------------------
    Public PolyLine(20) As String
    ''' <summary>
    ''' 51 slots. AggiungiLayer uses indices 0 to 23.
    ''' </summary>
    Public TabLayer(50) As String
    ''' <summary>
    ''' No type is given, so NomePart is an Object array with 31 slots. The largest index used is
    ''' 27, in AggiungiLinee.
    ''' </summary>
    Public NomePart(30)
    ''' <summary>
    ''' An upper bound of 13500 gives 13501 entries, indexed 0 to 13500, the same as ElencoY and
    ''' ElencoNome.
    ''' </summary>
    Public ElencoX(13500) As Double
    Public ElencoY(13500) As Double
    Public ElencoNome(13500) As String
    Public NumeroElenco As Long
    Public TempScalaDXF As Double
End Module
