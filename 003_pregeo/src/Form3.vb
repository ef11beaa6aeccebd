' Form3 is a dispatcher driven by the command line: on load it reads the process arguments, runs
' one operation on the arch2 table through the shared dtl helper, and then ends the program. Other
' handlers take year and protocol from the first line of RichTextBox1 (fields split on "|") and
' write the text back to the row whose IDLibretto the grid reports.
Imports System.Data.SQLite
Imports System.IO
Imports Microsoft.VisualBasic.ApplicationServices

Public Class Form3
    ''' <summary>
    ''' One helper on the archive database, shared by every handler in this form.
    ''' </summary>
    Dim dtl As Dp.Pregeo.DpSqlite = New Dp.Pregeo.DpSqlite("C:\PREGEO\ARCH\arch2.db")
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs)
        Dim IDLibretto As String
        Dim Natura As String
        Dim Anno As String
        ' Reads ID, nature and year from the first three cells of the first selected row; with no
        ' row selected this throws before the Try is reached.
        IDLibretto = GridLibPregeo1.SelectedRows(0).Cells(0).Value.ToString
        Natura = GridLibPregeo1.SelectedRows(0).Cells(1).Value.ToString
        Anno = GridLibPregeo1.SelectedRows(0).Cells(2).Value.ToString
        Try

            Dim pi As New ProcessStartInfo
            Dim proc As Process
            With pi
                .UseShellExecute = True
                .FileName = "C:\PREGEO\EXE\Elab.exe"
                .Arguments = " " & IDLibretto & " " & Natura & " " & Anno
                .WindowStyle = ProcessWindowStyle.Normal
                ' With UseShellExecute on, the "runas" verb asks Windows to start Elab.exe
                ' elevated. WaitForExit blocks the form until it closes, and the empty Catch
                ' swallows any failure, including a refused elevation.
                .Verb = "runas"
            End With
            proc = Process.Start(pi)
            proc.WaitForExit()

        Catch

        End Try
    End Sub
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs)
        Dim dt As DataTable
        ' Anno and Protocollo come from the text box's first line and are quoted by letteraleSql;
        ' Natura is always 'S'.
        dt = dtl.GetDataTable("SELECT * FROM arch2 WHERE Anno=" & letteraleSql(getAnno()) & " AND Protocollo=" & letteraleSql(getProtocollo()) & " AND Natura='S'")
        If Not IsNothing(dt) Then
            dt.Rows(0).Item("dat") = RichTextBox1.Text
            dt.Rows(0).Item("Stato") = "I"
            dt.Rows(0).Item("Protocollo") = getProtocollo()
            dt.Rows(0).Item("Anno") = getAnno()
            dt.Rows(0).Item("Natura") = "S"
            dtl.updateLibretto(dt, GridLibPregeo1.IDLibretto)
        End If
    End Sub
    Private Shared Function letteraleSql(valore As String) As String
        ' Trims the value and doubles single quotes, so "ab'c " becomes 'ab''c'.
        Return "'" & valore.Trim().Replace("'", "''") & "'"
    End Function
    Private Function getAnno() As String
        Dim st1() As String
        Dim Anno As String
        ' Takes the second "|" field and keeps its last four characters: for a first line
        ' "X|ABC2023|123", getAnno gives "2023" and getProtocollo gives "123".
        st1 = RichTextBox1.Lines(0).Split("|"c)
        Anno = st1(1)
        getAnno = Anno.Substring(Anno.Length - 4, 4)
    End Function
    Private Function getProtocollo() As String
        Dim st1() As String

        st1 = RichTextBox1.Lines(0).Split("|"c)
        getProtocollo = st1(2)

    End Function
    Private Function getNatura() As String
        Dim st1() As String
        st1 = RichTextBox1.Lines(1).Split("|"c)
        ' Seventh "|" field of the second line.
        getNatura = st1(6)
    End Function

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs)
        dtl.copyTable("arch2", "tmp")
    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs)
        dtl.CopyDataFromTableById("arch2", "tmp", GridLibPregeo1.IDLibretto)
    End Sub

    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs)
        Dim Libretto As Dictionary(Of String, String)
        Libretto = New Dictionary(Of String, String)
        ' Turns LF into CRLF, matching the vbCrLf that Aggiornalibretto splits on.
        Libretto.Add("dat", RichTextBox1.Text.Replace(Chr(10), Chr(13) + Chr(10)))
        Libretto.Add("Stato", "I")
        Libretto.Add("Protocollo", getProtocollo())
        Libretto.Add("Anno", getAnno())
        Libretto.Add("Natura", "S")
        Dim Clausola As String = "IDLibretto='" & GridLibPregeo1.IDLibretto & "'"
        dtl.Update("arch2", Libretto, Clausola)
    End Sub

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim cx As String
        cx = Command()
        ' Commands are matched as substrings, in this order; an empty command line lists the
        ' records.
        If InStr(cx, "ELENCO_LIBRETTI") > 0 _
        Or Trim(cx) = "" Then
            dtl.Elenco_Libretti_TXT()
        ElseIf InStr(cx, "ESPORTA_TUTTO") > 0 Then
            Dim st
            st = Split(cx, " ")

            ' The second space-separated token is the record number.
            NumeroLibretto = st(1)
            dtl.ESPORTA_TUTTO()
        ElseIf InStr(cx, "NUOVO_LIBRETTO") > 0 Then
            dtl.AddLibretto()
        ElseIf InStr(cx, "AGGIORNA_LIBRETTO") > 0 Then
            Dim st
            st = Split(cx, " ")
            ' Val returns 0 for a non-numeric token. IDLibretto must be set here, before
            ' Aggiornalibretto builds its WHERE clause.
            IDLibretto = CInt(Val(st(1)))
            Aggiornalibretto()

        ElseIf InStr(cx, "ELIMINA_LIBRETTO") > 0 Then
            MsgBox(cx)
            Dim st
            st = Split(cx, " ")
            dtl.deleteLibretto("arch2", dtl.GetLibretto(CInt(Val(st(1)))).Rows(0).Item("dat"))
        Else
            MsgBox("Comando non previsto!")
        End If

        End

    End Sub

    Public Sub Aggiornalibretto()
        Dim pathApp As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\OK_Geo\TEMP\"
        ' Creo la cartella TEMP se non esiste
        IO.Directory.CreateDirectory(pathApp)
        Dim Libretto As String
        ' Reads the exported text from Documents\OK_Geo\TEMP. A missing file throws.
        Libretto = My.Computer.FileSystem.ReadAllText(pathApp & "IMPORTA_LIBRETTO.TXT")
        Dim stp
        Dim st7
        stp = Split(Libretto, vbCrLf)
        st7 = Split(stp(0), "|")

        Dim Natura As String
        Natura = My.Computer.FileSystem.ReadAllText(pathApp & "ASSOCIA_ESTRATTO.TXT")
        Natura = UCase(Natura)
        If Natura = "" Then Natura = "N"

        Dim Libr As Dictionary(Of String, String)
        Libr = New Dictionary(Of String, String)
        Libr.Add("dat", Libretto)
        Libr.Add("Stato", "I")
        Libr.Add("Protocollo", st7(2))
        ' Mid from position 5 keeps the rest of the field: "ABCD2023" gives "2023".
        Libr.Add("Anno", Mid(st7(1), 5))
        Libr.Add("Natura", "S")
        Dim Clausola As String = "IDLibretto='" & IDLibretto & "'"
        dtl.Update("arch2", Libr, Clausola)
    End Sub

    Private Sub EliminalibrettoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EliminalibrettoToolStripMenuItem.Click
        ' Deletes using the dat column of the record fetched by the grid's current ID.
        dtl.deleteLibretto("arch2", dtl.GetLibretto(GridLibPregeo1.IDLibretto).Rows(0).Item("dat"))
    End Sub
End Class
