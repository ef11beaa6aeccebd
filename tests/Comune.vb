Imports System.IO
Imports Xunit

''' <summary>
''' What the tests share: temporary folders, the programs started as their own processes, and
''' windows answered with xdotool as a user would.
''' </summary>
Public Module Comune
    Public Function NuovaCartella() As String
        Dim Cartella As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Cartella)
        Return Cartella
    End Function

    ''' <summary>
    ''' Lays out a new OK_Geo folder as the README's Linux notes say, points CartellaOK_Geo at it and
    ''' returns it.
    ''' </summary>
    Public Function NuovoOKGeo() As String
        Dim OKGeo As String = Path.Combine(NuovaCartella(), "OK_Geo")
        Directory.CreateDirectory(OKGeo & "/Temp")
        Directory.CreateDirectory(OKGeo & "/ARCHIVI/PlanimetriePDF/TEMP")
        For Each Collegamento In {"Temp TEMP", "Temp temp", "TEMP ARCHIVI/PlanimetriePDF/temp", "DALISTA.TXT Temp/DALista.TXT"}
            Process.Start(New ProcessStartInfo("ln", "-s " & Collegamento) With {.UseShellExecute = False, .WorkingDirectory = OKGeo}).WaitForExit()
        Next
        CartellaOK_Geo = OKGeo
        Return OKGeo
    End Function

    ''' <summary>
    ''' Once a window titled Titolo shows, focuses it and runs xdotool's Comandi on it.
    ''' </summary>
    Public Function Rispondi(Titolo As String, Comandi As String) As Process
        Return Process.Start("xdotool", "search --sync --onlyvisible --name ""^" & Titolo & "$"" windowfocus sleep 0.5 " & Comandi)
    End Function

    ''' <summary>
    ''' Whether the answer was given within ten seconds; an answer still waiting is called off.
    ''' </summary>
    Public Function Risposto(Risposta As Process) As Boolean
        If Risposta.WaitForExit(10000) Then
            ' Gives the answered window time to go, before a next answer looks for the next window.
            Threading.Thread.Sleep(500)
            Return Risposta.ExitCode = 0
        End If
        Risposta.Kill()
        Return False
    End Function

    ''' <summary>
    ''' Runs a program built beside the tests from the folder Cartella, with its HOME there too, answers
    ''' each of its message boxes with its keys in turn, and waits for its end.
    ''' </summary>
    Public Sub Esegui(Programma As String, Argomenti As String, Cartella As String, ParamArray Risposte As String())
        Dim Avvio As New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Programma), Argomenti) With {.UseShellExecute = False, .WorkingDirectory = Cartella}
        Avvio.EnvironmentVariables("HOME") = Cartella
        Avvio.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim Processo = Process.Start(Avvio)
        For Each Tasti In Risposte
            Assert.True(Risposto(Rispondi(Path.GetFileNameWithoutExtension(Programma), Tasti)))
        Next
        Assert.True(Processo.WaitForExit(60000), "the program did not end")
    End Sub

    ''' <summary>
    ''' A dialog's toolbar button, by its designer name.
    ''' </summary>
    Public Function Pulsante(Finestra As Form, Nome As String) As ToolStripItem
        For Each Barra In Finestra.Controls.OfType(Of ToolStrip)()
            If Barra.Items.ContainsKey(Nome) Then Return Barra.Items(Nome)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The items of a dialog's list, by its designer name.
    ''' </summary>
    Public Function Elenco(Finestra As Form, Nome As String) As String()
        Return CType(Finestra.Controls(Nome), ListBox).Items.Cast(Of Object).Select(Function(Voce) Voce.ToString()).ToArray()
    End Function
End Module
