''' <summary>
''' Folders, files and routines that the suite's dialogs share.
''' </summary>
Public Module RoutineComuni
    ''' <summary>
    ''' OK_Geo's data folder in My Documents.
    ''' </summary>
    Public CartellaOK_Geo As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\OK_Geo"
    Public FileRemoto As String
    Public FileLocale As String
    ''' <summary>
    ''' Login level; at 10 the dialogs disable their toolbars.
    ''' </summary>
    Public Logato As Integer

    ''' <summary>
    ''' Copies a picture of the whole screen to the clipboard.
    ''' </summary>
    Public Sub ScattaUnaFoto()
        Dim Schermo As Rectangle = Screen.PrimaryScreen.Bounds
        Dim Flusso As New IO.MemoryStream()
        Using Foto As New Bitmap(Schermo.Width, Schermo.Height)
            Using Grafica As Graphics = Graphics.FromImage(Foto)
                Grafica.CopyFromScreen(Schermo.Location, Point.Empty, Schermo.Size)
            End Using
            ' The clipboard takes the picture as PNG: under Mono it can't store a bitmap drawn in memory.
            Foto.Save(Flusso, Imaging.ImageFormat.Png)
        End Using
        Clipboard.SetImage(Image.FromStream(Flusso))
    End Sub

    ''' <summary>
    ''' Closes the viewer window whose title holds the file's name.
    ''' </summary>
    Public Sub ChiudiVisualizzatorePdf(File As String)
        Dim Parti = Split(File, "\")
        Dim NomeFile As String = Parti(UBound(Parti))
        For Each Processo As Process In Process.GetProcesses()
            If InStr(Processo.MainWindowTitle, NomeFile, CompareMethod.Text) > 0 Then Processo.CloseMainWindow()
        Next
    End Sub
End Module
