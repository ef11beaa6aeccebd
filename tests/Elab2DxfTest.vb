Imports System.IO
Imports ELAB2DXF
Imports Xunit

''' <summary>
''' Tests of INCOLLADAGSTARCAD, which turns a CAD listing in the clipboard into rows of
''' Temp/Lista.TXT, and of COPIACOMANDIPERCAD, which turns Temp/CopiaXDP.XDP into the script
''' Temp/SCR.SCR.
''' </summary>
Public Class Elab2DxfTest
    ''' <summary>
    ''' One LINEA: its row joins both points' X,Y,Z and ends with the layer,
    ''' "LINEA|10,20,0,30,40,0|MURI".
    ''' </summary>
    Const Listato As String = "LINEA" & vbCrLf & "Layer: MURI" & vbCrLf & "Punto di inserimento: X=10  Y=20  Z=0" & vbCrLf & "Al punto: X=30  Y=40  Z=0" & vbCrLf

    <Fact>
    Public Sub IncollaDaListatoSalvato()
        Dim OKGeo As String = NuovoOKGeo()
        Clipboard.SetText(Listato)
        Dim Prima As New INCOLLADAGSTARCAD()
        Prima.Show()
        Prima.Close()
        ' With Lista.TXT gone and the clipboard empty, the second dialog can only rebuild the row
        ' from the listing the first one saved.
        File.Delete(OKGeo & "/Temp/Lista.TXT")
        Clipboard.Clear()
        Dim Seconda As New INCOLLADAGSTARCAD()
        Seconda.Show()
        Seconda.Close()
        Assert.Equal("LINEA|10,20,0,30,40,0|MURI", File.ReadAllText(OKGeo & "/Temp/Lista.TXT"))
    End Sub

    <Fact>
    Public Sub IncollaDagliAppuntiUnaRigaPerEntitaOrdinateESenzaDoppioni()
        Dim OKGeo As String = NuovoOKGeo()
        ' An older listing with a point at 9,9,9; no row with that point is expected, so the
        ' dialog must not use it.
        File.WriteAllText(OKGeo & "/Temp/DALISTA.TXT", "PUNTO" & vbCrLf & "Point: X=9  Y=9  Z=9")
        ' The prompt line must be dropped and the repeated LINEA kept once; "Chiusa" adds nothing
        ' to its polyline, and the two LOTTI polylines stay separate rows.
        Clipboard.SetText(Listato & "Premere INVIO per continuare:" & vbCrLf & Listato & String.Join(vbCrLf,
            "LWPOLYLINE", "Layer: CONFINI", "Punto: X=5  Y=6  Z=0",
            "PUNTO", "Layer: 0", "Point: X=5  Y=6  Z=0",
            "LWPOLYLINE", "Layer: LOTTI", "Punto: X=1  Y=2  Z=0", "Punto: X=3  Y=4  Z=0", "Chiusa",
            "TESTO", "Layer: NOMI", "Punto iniziale: X=7  Y=8  Z=0", "Altezza: 2.5", "Contenuti: P1", "Angolo di rotazione: 0",
            "CERCHIO", "Layer: CERCHI", "Punto centrale: X=50  Y=60  Z=0", "Raggio: 5",
            "ARCO", "Layer: CERCHI", "Punto centrale: X=70  Y=80  Z=0", "Raggio: 3", "Angolo di inizio: 10", "Angolo di fine: 90",
            "LWPOLYLINE", "Layer: LOTTI", "Punto: X=9  Y=9  Z=0"))
        Dim Finestra As New INCOLLADAGSTARCAD()
        Finestra.Show()
        ' The rows are sorted as text, so "LWPOLYLINE|1" comes before "|5" and "|9".
        Dim Attese = {"ARCO|70,80,0|3|10|90|CERCHI", "CERCHIO|50,60,0|5|CERCHI", "LINEA|10,20,0,30,40,0|MURI", "LWPOLYLINE|1,2,0|3,4,0|LOTTI",
                      "LWPOLYLINE|5,6,0|CONFINI", "LWPOLYLINE|9,9,0|LOTTI", "PUNTO|5,6,0|0", "TESTO|7,8,0|2.5|P1|0|NOMI"}
        Assert.Equal(Attese, File.ReadAllLines(OKGeo & "/Temp/Lista.TXT"))
        ' The dialog stays open on the rows it made.
        Assert.False(Finestra.IsDisposed)
        Assert.Equal(Attese, Elenco(Finestra, "ListBox2"))
        Finestra.Close()
        ' DALista.TXT keeps the listing as read from the clipboard: first line LINEA, and no
        ' prompt.
        Dim Righe = File.ReadAllLines(OKGeo & "/Temp/DALista.TXT")
        Assert.Equal("LINEA", Righe(0))
        Assert.DoesNotContain("Premere INVIO per continuare:", Righe)
    End Sub

    <Fact>
    Public Sub SenzaEntitaLoDiceENonScriveNulla()
        Dim OKGeo As String = NuovoOKGeo()
        Clipboard.Clear()
        ' Started before Show, since the box shown when the clipboard holds no entities must be
        ' answered before Show returns; --sync waits for it and space closes it.
        Dim Risposta = Rispondi("ELAB2DXF", "key space")
        Dim Finestra As New INCOLLADAGSTARCAD()
        Finestra.Show()
        Assert.True(Risposto(Risposta))
        Finestra.Close()
        Assert.False(File.Exists(OKGeo & "/Temp/Lista.TXT"))
    End Sub

    Const Disegno As String = "<PUNTO>,P1,1,0,2,0,0,0,0,100,50,0,1,0,0,0,3" & vbCrLf & "<LINEA>,0,0,0,10,10,0,3" & vbCrLf &
        "<CERCHIO>,5,5,0,2,4" & vbCrLf & "<ARCO>,100,50,0,10,100,200,2" & vbCrLf & "<TESTO>,1,2,0,2.5,0,0,0,0,0,CIAO" & vbCrLf

    Private Function ApriComandi() As COPIACOMANDIPERCAD
        File.WriteAllText(NuovoOKGeo() & "/Temp/CopiaXDP.XDP", Disegno)
        Dim Finestra As New COPIACOMANDIPERCAD()
        Finestra.Show()
        Return Finestra
    End Function

    <Fact>
    Public Sub ComandiPerCadUnoPerRecordConLArcoSuRigheProprie()
        Dim Finestra = ApriComandi()
        Dim Script As String = File.ReadAllText(CartellaOK_Geo & "/Temp/SCR.SCR")
        ' "|" stands for CRLF; Contains checks the order of lines within each run, not the order
        ' between runs.
        For Each Comando In {"CECOLOR 3|_POINT|100,50,0|_-LAYER _s NOMI |CECOLOR 1|_TEXT|103,50|2|100|P1",
                             "_-LAYER _s LINEE |CECOLOR 3|_LINE|0,0,0|10,10,0||_-LAYER _s CERCHI |CECOLOR 4|_CIRCLE|5,5|2",
                             "_-LAYER _s CERCHI |CECOLOR 2|_ARC|110,50|100,40|90,50|_TEXT|1,2|2.5|100|CIAO|_ZOOM _E|"}
            Assert.Contains(Comando.Replace("|", vbCrLf), Script)
        Next
        ' ListBox2 must hold the script's lines exactly, including any empty ones Split yields.
        Assert.Equal(Split(Script, vbCrLf), Elenco(Finestra, "ListBox2"))
        Finestra.Close()
    End Sub

    <Fact>
    Public Sub CopiaMetteIlDisegnoNegliAppunti()
        Dim Finestra = ApriComandi()
        Clipboard.Clear()
        ' Queued before the click, whose message box would otherwise keep PerformClick from
        ' returning.
        Dim Risposta = Rispondi("ELAB2DXF", "key space")
        Pulsante(Finestra, "ToolStripButton1").PerformClick()
        Assert.True(Risposto(Risposta))
        ' The clipboard gets the XDP text itself, not the script.
        Assert.Equal(Disegno, Clipboard.GetText())
        Finestra.Close()
    End Sub

    <Fact>
    Public Sub EsportaCopiaLoScriptDoveDiceIlDialogo()
        Dim Finestra = ApriComandi()
        Dim Copia As String = NuovaCartella() & "/COPIA.SCR"
        ' "--args 1" gives type only the path, so "key Return" runs as its own command and
        ' confirms the save dialog.
        Dim Dialogo = Rispondi("Scegli dove copiare il file", "type --args 1 " & Copia & " key Return")
        Dim Esito = Rispondi("Operazione completata", "key space")
        Pulsante(Finestra, "ToolStripButton2").PerformClick()
        ' And, not AndAlso, so both answers are waited for and a pending one killed even when the
        ' first failed.
        Assert.True(Risposto(Dialogo) And Risposto(Esito))
        Assert.Equal(File.ReadAllText(CartellaOK_Geo & "/Temp/SCR.SCR"), File.ReadAllText(Copia))
        Finestra.Close()
    End Sub

    <Fact>
    Public Sub ScattaUnaFotoLasciaLImmagineNegliAppunti()
        Dim Finestra = ApriComandi()
        ' Cleared first, so an image found afterwards can only come from the click.
        Clipboard.Clear()
        Pulsante(Finestra, "ToolStripButton8").PerformClick()
        Assert.True(Clipboard.ContainsImage())
        Finestra.Close()
    End Sub
End Class
