Imports System.IO
Imports OK_GeoArchivio
Imports Xunit

''' <summary>
''' Tests of PlanimetriePDF, each run on a fresh OK_Geo folder, reading the dialog's lists and
''' buttons by their designer names.
''' </summary>
Public Class ArchivioTest
    ''' <summary>
    ''' A one-page PDF whose text is Righe, a line each.
    ''' </summary>
    Private Sub ScriviPlanimetria(Pdf As String, ParamArray Righe As String())
        ' Each line after the first moves 14 units down from 10,180, so Righe "a","b" give "BT /F1
        ' 10 Tf 10 180 Td (a) Tj 0 -14 Td (b) Tj ET".
        Dim Testo As String = "BT /F1 10 Tf 10 180 Td (" & String.Join(") Tj 0 -14 Td (", Righe) & ") Tj ET"
        File.WriteAllText(Pdf, String.Join(vbLf, "%PDF-1.4", "1 0 obj<</Type/Catalog/Pages 2 0 R>>endobj",
            "2 0 obj<</Type/Pages/Kids[3 0 R]/Count 1>>endobj",
            "3 0 obj<</Type/Page/Parent 2 0 R/MediaBox[0 0 300 200]/Resources<</Font<</F1 4 0 R>>>>/Contents 5 0 R>>endobj",
            "4 0 obj<</Type/Font/Subtype/Type1/BaseFont/Courier>>endobj",
            "5 0 obj<</Length " & Testo.Length & ">>stream", Testo, "endstream endobj", "trailer<</Root 1 0 R>>", ""))
    End Sub

    Private Function Apri(ParamArray Pdf As String()) As PlanimetriePDF
        Dim Archivio As String = NuovoOKGeo() & "/ARCHIVI/PlanimetriePDF/"
        For Each Nome In Pdf
            ScriviPlanimetria(Archivio & Nome, "Comune: ROMA - Foglio: < 12", "Particella: 345", "Subalterno: 6> altro",
                              "Rif. Data presentazione: no", "Data presentazione: 01/02/2024")
        Next
        ' The dialog is made after the PDFs exist, since the tests read its list straight after
        ' Show.
        Dim Finestra As New PlanimetriePDF()
        Finestra.Show()
        Return Finestra
    End Function

    <Fact>
    Public Sub ElencaInMaiuscoloSoloIPdf()
        ' A non-PDF file and mixed-case names check that only PDFs are listed, upper-cased and
        ' sorted.
        File.WriteAllText(NuovoOKGeo() & "/ARCHIVI/PlanimetriePDF/note.txt", "")
        Dim Finestra = Apri("b.pdf", "A.PDF")
        Assert.Equal({"A.PDF", "B.PDF"}, Elenco(Finestra, "ListBox1"))
        Assert.True(Finestra.Controls("ToolStrip1").Enabled)
        Finestra.Close()
    End Sub

    <Fact>
    Public Sub LaPlanimetriaSceltaMostraIDatiCatastali()
        Dim Finestra = Apri("PLAN.PDF")
        CType(Finestra.Controls("ListBox1"), ListBox).SelectedIndex = 0
        ' The first line splits at "-" and loses "< ", "Subalterno: 6> altro" keeps only what
        ' precedes ">", and the "Rif." line is left out.
        Assert.Equal({"Comune: ROMA ", " Foglio: 12", "Particella: 345", "Subalterno: 6", "Data presentazione: 01/02/2024"},
                     Elenco(Finestra, "ListBox3"))
        Assert.Contains("Rif. Data presentazione: no", Elenco(Finestra, "ListBox2"))
        Finestra.Close()
    End Sub

    <Fact>
    Public Sub SenzaSceltaIPulsantiNonFannoNullaEUnPdfIlleggibileNonHaDati()
        Dim Finestra = Apri("PLAN.PDF")
        For Each Nome In {"ToolStripButton2", "ToolStripButton3", "ToolStripButton5", "ToolStripButton6"}
            Pulsante(Finestra, Nome).PerformClick()
        Next
        ' Overwriting the listed file with text that is no PDF leaves the selection nothing to
        ' extract, so the data list must stay empty.
        File.WriteAllText(CartellaOK_Geo & "/ARCHIVI/PlanimetriePDF/PLAN.PDF", "non un pdf")
        CType(Finestra.Controls("ListBox1"), ListBox).SelectedIndex = 0
        Assert.Empty(Elenco(Finestra, "ListBox3"))
        Finestra.Close()
    End Sub

    <Fact>
    Public Sub Planimetrie2DxfParteSullaCopiaInTemp()
        Dim Registro As String = NuovaCartella()
        ' Under Mono, Path.GetTempPath reads TMPDIR, and the started program inherits it, so its
        ' log lands in Registro; TMPDIR is cleared only after the click.
        Environment.SetEnvironmentVariable("TMPDIR", Registro)
        Dim Finestra = Apri("PLAN.PDF")
        File.WriteAllText(CartellaOK_Geo & "/Temp/VECCHIO.TXT", "")
        CType(Finestra.Controls("ListBox1"), ListBox).SelectedIndex = 0
        Pulsante(Finestra, "ToolStripButton3").PerformClick()
        Finestra.Close()
        Environment.SetEnvironmentVariable("TMPDIR", Nothing)
        ' TEMP and the logged temp are one folder, joined by the link NuovoOKGeo makes.
        Assert.True(File.Exists(CartellaOK_Geo & "/ARCHIVI/PlanimetriePDF/TEMP/PLAN.PDF"))
        Assert.False(File.Exists(CartellaOK_Geo & "/Temp/VECCHIO.TXT"))
        ' The program is not waited for, so its log is polled for up to ten seconds.
        For Attesa = 1 To 100
            If File.Exists(Registro & "/Planimetrie2dxf.log") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(CartellaOK_Geo & "\ARCHIVI\PlanimetriePDF\temp\PLAN.PDF" & vbLf, File.ReadAllText(Registro & "/Planimetrie2dxf.log"))
    End Sub

    <Fact>
    Public Sub ConLogato10LaBarraEDisabilitata()
        ' Logato is shared module state read when the dialog opens; it goes back to 0 at once so
        ' the other tests keep their toolbar.
        Logato = 10
        Dim Finestra = Apri()
        Logato = 0
        Assert.False(Finestra.Controls("ToolStrip1").Enabled)
        Finestra.Close()
    End Sub
End Class
