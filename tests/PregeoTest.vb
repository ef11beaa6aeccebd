Imports System.Data.SQLite
Imports System.IO
Imports Xunit

''' <summary>
''' Tests of pregeo.exe run with a command and an IDLibretto, working on the SQLite table arch2 and
''' on text files in OK_Geo/TEMP.
''' </summary>
Public Class PregeoTest
    ''' <summary>
    ''' A two-row libretto whose first row's third field, 7, is the protocol; NuovoArchivio swaps it
    ''' for each record's own.
    ''' </summary>
    Const Libretto As String = "0|01012024|7|ROSSI|ROMA|" & vbCrLf & "9|riga due|" & vbCrLf

    Private Cartella As String = NuovaCartella()
    Private Temp As String = Cartella & "/OK_Geo/TEMP/"

    ''' <summary>
    ''' Runs Sql on the archive in the working folder, made from arch2.sql at first, with Valori as its
    ''' parameters @0, @1...; returns the first value read, as text.
    ''' </summary>
    Private Function Archivio(Sql As String, ParamArray Valori As Object()) As String
        ' Set before the connection opens, so the archive is found from the same folder pregeo.exe
        ' runs in.
        Environment.CurrentDirectory = Cartella
        Using Connessione As New SQLiteConnection("Data Source=C:\PREGEO\ARCH\arch2.db")
            Connessione.Open()
            Dim Comando As New SQLiteCommand(Sql, Connessione)
            For Indice = 0 To Valori.Length - 1
                Comando.Parameters.AddWithValue("@" & Indice, Valori(Indice))
            Next
            ' ExecuteScalar gives the first column of the first row; Convert.ToString turns a
            ' missing or null value into "".
            Return Convert.ToString(Comando.ExecuteScalar())
        End Using
    End Function

    Private Sub NuovoArchivio(ParamArray Protocolli As String())
        Directory.CreateDirectory(Temp)
        ' Each test builds its archive anew from the schema script beside the tests.
        Archivio(File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory & "arch2.sql"))
        For Indice = 0 To Protocolli.Length - 1
            ' IDLibretto follows argument order from 1: NuovoArchivio("10","9") gives record 1
            ' protocol 10 and record 2 protocol 9.
            Archivio("INSERT INTO arch2 (IDLibretto, Anno, Protocollo, Stato, Natura, dat) VALUES (@0, '2024', @1, 'I', 'S', @2)",
                     Indice + 1, Protocolli(Indice), Libretto.Replace("|7|", "|" & Protocolli(Indice) & "|"))
        Next
    End Sub

    Private Sub Pregeo(Comando As String, ParamArray Risposte As String())
        Esegui("pregeo.exe", Comando, Cartella, Risposte)
    End Sub

    <Fact>
    Public Sub ElencoInOrdineNumericoDiProtocollo()
        NuovoArchivio("10", "9")
        Pregeo("ELENCO_LIBRETTI")
        ' Protocols compare as numbers, 9 before 10 where text would put "10" first; the first
        ' field is the row's place, the sixth its IDLibretto.
        Assert.Equal({"1|2024|9|S|I|2|0|01012024|9|ROSSI|ROMA||9|riga due||||", "2|2024|10|S|I|1|0|01012024|10|ROSSI|ROMA||9|riga due||||"},
                     File.ReadAllLines(Temp & "ELENCO_LIBRETTI.TXT").Select(Function(Riga) Riga.TrimEnd(CChar(vbCr))))
    End Sub

    <Fact>
    Public Sub EsportaTuttoScriveOgniFileAncheDaColonneVuote()
        NuovoArchivio("7", "8")
        ' "~" separates the Diagnostici lines, which the export writes one per CRLF line.
        Archivio("UPDATE arch2 SET Diagnostici = 'uno~due' WHERE IDLibretto = 1")
        ' Its fields come out joined by commas, each followed by one: "P1,1.5,2.25,3,".
        Archivio("INSERT INTO Punti VALUES (1, 'P1', 1.5, 2.25, 3)")
        ' A file left from another libretto, which the export must empty since this record has no
        ' proposal.
        File.WriteAllText(Temp & "ESPORTA_PROPOSTA.TXT", "di un altro libretto")
        Pregeo("ESPORTA_TUTTO 1")
        Assert.Equal(Libretto, File.ReadAllText(Temp & "ESPORTA_LIBRETTO.TXT"))
        Assert.Equal("uno" & vbCrLf & "due", File.ReadAllText(Temp & "ESPORTA_ELABORAZIONE.TXT"))
        For Each Vuoto In {"ESPORTA_PROPOSTA", "ESPORTA_SUR", "ASSOCIA_ESTRATTO"}
            Assert.Equal("", File.ReadAllText(Temp & Vuoto & ".TXT"))
        Next
        Assert.Equal("P1,1.5,2.25,3," & vbCrLf, File.ReadAllText(Temp & "ESPORTA_PUNTI_ELABORATI.TXT"))
    End Sub

    <Fact>
    Public Sub NuovoLibrettoPrendeAnnoENomeDallaPrimaRiga()
        NuovoArchivio()
        File.WriteAllText(Temp & "IMPORTA_LIBRETTO.TXT", Libretto)
        File.WriteAllText(Temp & "ASSOCIA_ESTRATTO.TXT", "estratto.emp")
        Pregeo("NUOVO_LIBRETTO")
        ' Year and protocol come from the imported first row; the EMP name is stored upper-cased,
        ' "estratto.emp" as "ESTRATTO.EMP".
        Assert.Equal("1|2024|7|247|I|S|ESTRATTO.EMP", Archivio("SELECT IDLibretto || '|' || Anno || '|' || Protocollo || '|' || Nomedat || '|' || Stato || '|' || Natura || '|' || NomeFileEstrattoEMP FROM arch2"))
        Pregeo("NUOVO_LIBRETTO")
        ' Importing the same text again adds record 2 rather than replacing record 1.
        Assert.Equal("2", Archivio("SELECT MAX(IDLibretto) FROM arch2"))
    End Sub

    <Fact>
    Public Sub AggiornaLibrettoNeSostituisceIlTesto()
        NuovoArchivio("7", "8")
        Dim Nuovo As String = "0|02022025|9|BIANCHI|ROMA|" & vbCrLf
        File.WriteAllText(Temp & "IMPORTA_LIBRETTO.TXT", Nuovo)
        File.WriteAllText(Temp & "ASSOCIA_ESTRATTO.TXT", "")
        Pregeo("AGGIORNA_LIBRETTO 2")
        ' Only record 2 takes the new text, with year and protocol from its first row; record 1
        ' keeps its own.
        Assert.Equal(Nuovo & "|2025|9", Archivio("SELECT dat || '|' || Anno || '|' || Protocollo FROM arch2 WHERE IDLibretto = 2"))
        Assert.Equal(Libretto, Archivio("SELECT dat FROM arch2 WHERE IDLibretto = 1"))
    End Sub

    <Fact>
    Public Sub EliminaLibrettoTogliSoloQuello()
        NuovoArchivio("7", "8")
        ' Deleting shows a message box, answered with space; only record 2 must remain.
        Pregeo("ELIMINA_LIBRETTO 1", "key space")
        Assert.Equal("2", Archivio("SELECT group_concat(IDLibretto) FROM arch2"))
    End Sub

    <Fact>
    Public Sub UnComandoSconosciutoNonCambiaNulla()
        NuovoArchivio("7")
        ' An unknown command only shows a box: the archive keeps its row and TEMP gets no file.
        Pregeo("CANCELLA_TUTTO", "key space")
        Assert.Equal("1|" & Libretto, Archivio("SELECT group_concat(IDLibretto || '|' || dat) FROM arch2"))
        Assert.Empty(Directory.GetFiles(Temp))
    End Sub
End Class
