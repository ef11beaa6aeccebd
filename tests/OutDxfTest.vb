Imports System.IO
Imports Xunit

''' <summary>
''' Runs OutDXF.exe as its own process on MAPPA files in a folder each test instance makes, then
''' reads MAPPA.DXF back as one "code=value|" string per record.
''' </summary>
Public Class OutDxfTest
    ''' <summary>
    ''' Point rows give Y before X, so P2 "2000|1010" becomes 10=1010, 20=2000; the 7 row is polygon
    ''' 123 over P1..P3, the 6 row a distance P1-P2.
    ''' </summary>
    Const Rilievo As String = "8|P1|2000|1000|" & vbCrLf & "8|P2|2000|1010|" & vbCrLf & "8|P3|1990|1010|" & vbCrLf &
        "7|3|P1|P2|P3|123|A|B|" & vbCrLf & "6|DISTANZA|P1|P2|" & vbCrLf
    ''' <summary>
    ''' Frame at X 1000, Y 2000 with scale 0.5: the 40x20 pixel image spans 20x10 units, the corners
    ''' 1000..1020 by 1990..2000 that the INQUADRAMENTO polyline checks.
    ''' </summary>
    Const Inquadramento As String = "0|INQUADRAMENTO|2000|1000|0.5|" & vbCrLf
    ''' <summary>
    ''' DXC rows, again Y before X: Q1 at X 1000, Y 1990, and a RILIEVO_RC line to 1005,1995.
    ''' </summary>
    Const Offset As String = "P|Q1,1990,1000,5.5,RILIEVO_NP,DD1" & vbCrLf & "L|Q1,1990,1000,0,1995,1005,0,RILIEVO_RC" & vbCrLf

    Private Cartella As String = NuovaCartella()

    ''' <summary>
    ''' Runs OutDXF on MAPPA, beside a 40x20 pixel MAPPA.PNG, with the EMP and DXC given, answering each
    ''' message box with its keys in turn.
    ''' </summary>
    Private Sub Converti(Emp As String, Dxc As String, Argomento As String, ParamArray Risposte As String())
        Using Immagine As New Bitmap(40, 20)
            Immagine.Save(Cartella & "/MAPPA.PNG", Imaging.ImageFormat.Png)
        End Using
        If Emp IsNot Nothing Then File.WriteAllText(Cartella & "/MAPPA.EMP", Emp)
        If Dxc IsNot Nothing Then File.WriteAllText(Cartella & "/MAPPA.DXC", Dxc)
        Esegui("OutDXF.exe", Argomento, Cartella, Risposte)
    End Sub

    ''' <summary>
    ''' The DXF's records, each as "code=value|code=value|..." from its group 0 on.
    ''' </summary>
    Private Function Records() As String()
        Dim Righe = File.ReadAllLines(Cartella & "/MAPPA.DXF")
        Dim Testo As New Text.StringBuilder()
        ' Lines go in pairs, code then value; stopping at Length-2 keeps Riga+1 in range and drops
        ' an unpaired last line.
        For Riga = 0 To Righe.Length - 2 Step 2
            ' Codes are trimmed and values kept as written, hence " .5" below; each group 0 opens
            ' a new record, so the first element is empty.
            If Trim(Righe(Riga)) = "0" Then Testo.Append(vbLf)
            Testo.Append(Trim(Righe(Riga)) & "=" & Righe(Riga + 1) & "|")
        Next
        Return Testo.ToString().Split(CChar(vbLf))
    End Function

    Private Function Record(Tipo As String, ParamArray Parti As String()) As String
        ' Each part must follow a "|", so it matches whole pairs, possibly several in a row;
        ' Nothing comes back when no record fits, which Assert.Null relies on.
        Return Records().FirstOrDefault(Function(R) R.StartsWith("0=" & Tipo & "|") AndAlso Parti.All(Function(Parte) R.Contains("|" & Parte & "|")))
    End Function

    ''' <summary>
    ''' Answers a message box with the button that Tab moves the focus to.
    ''' </summary>
    Const No As String = "key Tab space"

    <Fact>
    Public Sub ConverteRilievoEImmagineInDxf()
        Converti("0|ESTRATTO|" & vbCrLf & Rilievo & Inquadramento, Offset, "mappa.x", No)
        Assert.NotNull(Record("LWPOLYLINE", "8=INQUADRAMENTO", "10=1000|20=2000|10=1020.000000|20=2000|10=1020.000000|20=1990.000000|10=1000|20=1990.000000|10=1000|20=2000"))
        Assert.NotNull(Record("IMAGE", "10=1000.000000|20=1990.000000|30=0.0|11= .5|21=0.0|31=0.0|12=0.0|22= .5|32=0.0|13=40|23=20"))
        Assert.NotNull(Record("IMAGEDEF", "1=MAPPA.PNG"))
        Assert.NotNull(Record("DICTIONARY", "3=MAPPA|350=43"))
        ' The view centres on the frame: (1000+1020)/2 = 1010 and (1990+2000)/2 = 1995.
        Assert.NotNull(Record("VPORT", "12=1010.000000|22=1995.000000"))
        For Each Livello In {"ESTRATTO", "ESTRATTO_MI", "123", "RILIEVO_RC"}
            Assert.NotNull(Record("LAYER", "2=" & Livello))
        Next
        Dim P1 As String = "10=1000.0000000000000|20=2000.0000000000000"
        Assert.NotNull(Record("TEXT", "8=ESTRATTO", P1, "1=P1"))
        Assert.NotNull(Record("POINT", "8=ESTRATTO", P1))
        Assert.NotNull(Record("LWPOLYLINE", "8=123", P1 & "|10=1010.0000000000000|20=2000.0000000000000|10=1010.0000000000000|20=1990.0000000000000"))
        Assert.NotNull(Record("TEXT", "8=ESTRATTO_IP", "1=123"))
        Assert.NotNull(Record("TEXT", "8=RILIEVO_NP", "1=Q1"))
        Assert.NotNull(Record("POINT", "8=RILIEVO_SP", "10=1000.0000000000000|20=1990.0000000000000"))
        Assert.NotNull(Record("LINE", "8=RILIEVO_RC", "11=1005.0000000000000|21=1995.0000000000000"))
        Assert.NotNull(Record("LINE", "8=ESTRATTO_MI", P1 & "|30=0.0|11=1010.0000000000000|21=2000.0000000000000"))
    End Sub

    <Fact>
    Public Sub UnaPlanimetriaNonHaLivelliCanoniciNeNomiDiPunto()
        ' A PLANIMETRIA header instead of ESTRATTO moves polygon and image to their own layers and
        ' drops the point names and ESTRATTO layers; DXC lines stay.
        Converti("0|PLANIMETRIA|" & vbCrLf & Rilievo & Inquadramento, Offset, "mappa.x", No)
        Assert.NotNull(Record("LWPOLYLINE", "8=DOCFA_POLIGONI"))
        Assert.NotNull(Record("IMAGE", "8=PLANIMETRIA_IMMAGINE"))
        Assert.NotNull(Record("LINE", "8=RILIEVO_RC"))
        Assert.Null(Record("TEXT", "1=P1"))
        Assert.Null(Record("POINT", "8=ESTRATTO"))
        Assert.DoesNotContain(Records(), Function(R) R.StartsWith("0=LAYER|") AndAlso R.Contains("|2=ESTRATTO"))
    End Sub

    <Fact>
    Public Sub SenzaInquadramentoIncorniciaLImmagineSullOrigine()
        ' With no frame row and no DXC, one more box comes first, and the image is framed from the
        ' origin at one unit per pixel, down to -20.
        Converti(Rilievo, Nothing, "mappa.x", "key space", No)
        Assert.NotNull(Record("LWPOLYLINE", "8=INQUADRAMENTO", "10=0|20=0|10=40.000000|20=0|10=40.000000|20=-20.000000|10=0|20=-20.000000|10=0|20=0"))
    End Sub

    <Fact>
    Public Sub SenzaArgomentoOSenzaEmpLoDiceENonScriveNulla()
        ' No argument, then no EMP: each run shows one box and writes no DXF.
        Converti(Nothing, Nothing, "", "key space")
        Converti(Nothing, Nothing, "mappa.x", "key space")
        Assert.False(File.Exists(Cartella & "/MAPPA.DXF"))
    End Sub
End Class
