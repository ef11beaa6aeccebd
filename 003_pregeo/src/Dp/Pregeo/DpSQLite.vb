' Wraps an SQLite database behind helpers that open a fresh connection for each call and close it
' before returning, so calls share only the connection string set by a constructor. Reads come
' back as DataTables through GetDataTable. Writes go through ExecuteNonQuery, Update or Insert,
' and the last two bind column values as @-named parameters. Most public methods work on the arch2
' table and find a record either by IDLibretto or by year, protocol and nature taken from the
' first line of a pipe-delimited text record. Several routines exchange records and point lists
' through fixed-name text files in a TEMP folder under the user's Documents, while CopiaLibretto,
' updateLibretto and RestoreProposta keep a copy of a record in a tmp table cloned from arch2.
Imports System.Data.SQLite
Imports System.Environment
Imports System.Globalization
Imports System.IO
Imports System.Text


Namespace Dp.Pregeo
Public Class DpSqlite

    ''' <summary>
    ''' Set once by a constructor and read by every method; each call opens its own connection from
    ''' it.
    ''' </summary>
    Private dbConnectionString As String

    Public Sub New(inputFile As String)
        ' Only the data source is set, so an input of x.db gives Data Source=x.db.
        dbConnectionString = String.Format("Data Source={0}", inputFile)
    End Sub
    ''' <summary>
    ''' Writes each pair as key=value; in the dictionary's enumeration order.
    ''' </summary>
    Public Sub New(connectionOpts As Dictionary(Of String, String))
        Dim str As String = ""
        For Each item In connectionOpts
            str += String.Format("{0}={1}; ", item.Key, item.Value)
        Next
        ' The length comes from the untrimmed text, so only the trailing space goes: 'Data
        ' Source=x.db; ' has 18 characters, and Substring(0, 17) of the trimmed text keeps 'Data
        ' Source=x.db;'. An empty dictionary gives a length of -1, and Substring throws.
        str = str.Trim().Substring(0, str.Length - 1)
        dbConnectionString = str

    End Sub

    ''' <summary>
    ''' A failing Fill is swallowed and Nothing is returned after the connection is closed. A
    ''' failure while opening reaches the caller, because the outer handler catches only
    ''' DBConcurrencyException.
    ''' </summary>
    Public Function GetDataTable(sql As String) As DataTable

        Try
            Dim cn As New SQLiteConnection(dbConnectionString)
            Dim DatTab As New DataTable
            cn.Open()
            Dim da As New SQLiteDataAdapter(sql, cn)

            Try
                da.Fill(DatTab)

            Catch
                ' This early return has no Finally covering it, so the connection must be closed
                ' here.
                cn.Close()
                Return Nothing
            End Try
            cn.Close()
            Return DatTab

        Catch ex As DBConcurrencyException
            Dim msg As String
            msg = "Concurrency violation" + vbCrLf
            ' Shows the first column of the row involved in the conflict.
            msg = msg & ex.Row(0)
            MessageBox.Show(msg)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the affected row count. Finally closes the connection even when the statement
    ''' throws, and the exception then reaches the caller.
    ''' </summary>
    Private Function ExecuteNonQuery(ByVal sql As String) As Integer
        Dim result As Integer
        Dim cn As New SQLiteConnection(dbConnectionString)
        cn.Open()
        Dim cmd As New SQLiteCommand(cn)
        cmd.CommandText = sql
        Try
            result = cmd.ExecuteNonQuery
        Finally
            cn.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as text. No row gives Nothing and so an empty
    ''' string, and a DBNull value also prints as an empty string.
    ''' </summary>
    Private Function ExecuteScalar(ByVal sql As String) As String
        Dim cn As New SQLiteConnection(dbConnectionString)
        cn.Open()
        Dim cmd As New SQLiteCommand(cn)
        cmd.CommandText = sql
        Dim value As Object
        Try
            value = cmd.ExecuteScalar
        Finally
            cn.Close()
        End Try
        If Not (value Is Nothing) Then
            Return value.ToString

        End If
        Return ""

    End Function

    'Pubblica
    Public Function Update(tableName As String, data As Dictionary(Of String, String), where As String) As Boolean
        ' Keys become SET col = @col pairs and values are bound as parameters, while tableName,
        ' the keys and where go into the SQL text as given. Any SQL error is shown in a message
        ' box and reported as False, and the connection is closed in both cases.
        Dim cn As New SQLiteConnection(dbConnectionString)
        Dim vals As String = ""
        Dim returnCode As Boolean = True
        ' With an empty dictionary vals stays empty and the statement reads UPDATE t SET  WHERE
        ' ..., which fails and returns False.
        If data.Count() >= 1 Then
            For Each item In data
                vals += String.Format(" {0} = {1},", item.Key, "@" & item.Key)
            Next
            ' Drops the trailing comma: {Stato=I, Natura=S} gives ' Stato = @Stato, Natura =
            ' @Natura'.
            vals = vals.Substring(0, vals.Length - 1)
        End If

        cn.Open()
        Try
            ' Strips a where keyword because the format adds its own, so 'WHERE Anno=2020' and
            ' 'Anno=2020' give the same condition. Only these two exact casings are removed, and
            ' every occurrence in the text goes, not just the first.
            If where.Contains("where") Then where = where.Replace("where", "")
            If where.Contains("WHERE") Then where = where.Replace("WHERE", "")
            Dim cmd As New SQLiteCommand(String.Format("UPDATE {0} SET {1} WHERE {2}", tableName, vals, where), cn)
            For Each item In data
                cmd.Parameters.AddWithValue("@" & item.Key, item.Value)
            Next
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            returnCode = False
        End Try
        cn.Close()
        Return returnCode

    End Function

    ''' <summary>
    ''' Unlike Update, the condition follows a fixed where keyword and must not contain one itself.
    ''' The exception from ExecuteNonQuery becomes a message box and False.
    ''' </summary>
    Private Function Delete(tableName As String, where As String) As Boolean
        Dim returnCode As Boolean = True
        Try
            ExecuteNonQuery(String.Format("delete from {0} where {1};",
                                   tableName,
                                   where))
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            returnCode = False
        End Try
        Return returnCode

    End Function

    Public Function Insert(tableName As String, data As Dictionary(Of String, String)) As Boolean
        Dim cn As New SQLiteConnection(dbConnectionString)
        Dim columns As String = ""
        Dim values As String = ""
        Dim returnCode As Boolean = True
        For Each item In data
            columns += String.Format(" {0},", item.Key)
            values += String.Format(" {0},", "@" & item.Key)
        Next
        ' An empty dictionary makes Substring(0, -1) throw before the connection opens, and that
        ' exception reaches the caller.
        columns = columns.Substring(0, columns.Length - 1)
        values = values.Substring(0, values.Length - 1)
        cn.Open()
        Try
            Dim cmd As New SQLiteCommand(String.Format("insert into {0}({1}) values({2});", tableName, columns, values), cn)
            For Each item In data
                cmd.Parameters.AddWithValue("@" & item.Key, item.Value)
            Next
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            returnCode = False
        End Try

        cn.Close()
        Return returnCode

    End Function

    ''' <summary>
    ''' Copies every column of the rows with the given IDLibretto, so both tables need matching
    ''' column layouts. The row count converts to Boolean, so copying nothing returns False.
    ''' </summary>
    Public Function CopyDataFromTableById(TabellaOrigine As String, TabellaDestinazione As String, id As Integer) As Boolean
        Dim sql As String = "Insert INTO " + TabellaDestinazione + " Select * FROM " + TabellaOrigine + " WHERE IDLibretto=" + id.ToString()
        Return ExecuteNonQuery(sql)

    End Function

    ''' <summary>
    ''' Where is appended after a single space and must carry its own WHERE keyword, as
    ''' CopiaLibretto's does. An empty string copies the whole table.
    ''' </summary>
    Public Function CopyDataFromTable(TabellaOrigine As String, TabellaDestinazione As String, Where As String) As Boolean
        Dim sql As String = "Insert INTO " + TabellaDestinazione + " Select * FROM " + TabellaOrigine + " " + Where
        Return ExecuteNonQuery(sql)

    End Function
    ''' <summary>
    ''' Reads origin's stored CREATE statement from sqlite_master and runs it under the new name,
    ''' giving the same columns with no rows. Quotes in origin are doubled for the literal, and if
    ''' origin does not exist, Rows(0) throws.
    ''' </summary>
    Public Function copyTable(origin As String, NewName As String) As String
        Dim SqlGetCode As String = "SELECT sql FROM sqlite_master" & _
            " WHERE type='table' AND name='" + Replace(origin, "'", "''") + "'"
        Dim dt As DataTable = GetDataTable(SqlGetCode)
        Dim SqlCreate As String = CStr(dt.Rows(0).Item(0))

        ' Every occurrence of origin in the statement text is replaced, including any inside
        ' column names or defaults.
        SqlCreate = SqlCreate.Replace(origin, NewName)
        ' IF NOT EXISTS leaves an existing table as it is, together with its rows, so repeated
        ' calls from CopiaLibretto reuse tmp.
        SqlCreate = SqlCreate.Replace("CREATE TABLE", "CREATE TABLE IF NOT EXISTS")

        'Crea nuova tabella (tmp) identica a arch2
        ExecuteNonQuery(SqlCreate)
        ' Reached only when the statement ran; a failed CREATE throws from ExecuteNonQuery
        ' instead.
        Return True
    End Function

    ''' <summary>
    ''' Empties each table listed in sqlite_master in name order and keeps the definitions.
    ''' ClearTable catches its own errors, so one failing table does not stop the loop, and True is
    ''' still returned.
    ''' </summary>
    Private Function ClearDB() As Boolean
        Dim DBTables As DataTable

        Try
            DBTables = GetDataTable("select NAME from SQLITE_MASTER where type='table' order by NAME;")
            For Each table As DataRow In DBTables.Rows
                ClearTable(table("NAME").ToString())
            Next
            Return True

        Catch
            Return False

        End Try

    End Function

    ''' <summary>
    ''' A delete with no condition removes all rows, and a failure gives False instead of an
    ''' exception.
    ''' </summary>
    Private Function ClearTable(table As String) As Boolean
        Try
            ExecuteNonQuery(String.Format("delete from {0};", table))
            Return True
        Catch
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes one pipe-delimited line per arch2 row to ELENCO_LIBRETTI.TXT and returns an empty
    ''' table that carries only the ConfigureDTlib columns. Any failure is logged to the debug
    ''' output and gives Nothing.
    ''' </summary>
    Public Function Elenco_Libretti_TXT() As DataTable
        Dim i As Integer = 1
        Dim str, strPath As String
        Try
            ' CAST sorts protocols as numbers, so 9 comes before 10 instead of after it as in text
            ' order.
            Dim dttmp As DataTable = GetDataTable("SELECT Anno, Protocollo, Nomedat, Stato, Natura, dat, agg, NomeFileEstrattoEMP, Datae, IDLibretto FROM arch2 ORDER BY Anno ASC, CAST(Protocollo AS int) ASC")
            Dim dtmp2 As New DataTable
            dtmp2 = ConfigureDTlib(dtmp2)
            For Each row As DataRow In dttmp.Rows
                Dim Libretto As String = CStr(row("dat"))
                ' The first two lines of the stored text become fields 7 and 8 of the output line.
                ' A record with a single line makes rg(1) throw, which ends the whole list.
                Dim rg As Object = Split(Libretto, vbCrLf)
                ' Each line starts with a 1-based counter and ends with a pipe before the CRLF,
                ' e.g. 1|2020|15|S|I|3|first|second|N|date|.
                str = str & i.ToString & "|" &
                    row("Anno") & "|" &
                    row("Protocollo").ToString & "|" &
                    row("Natura") & "|" &
                    row("Stato") & "|" &
                    row("IDLibretto") & "|" &
                    rg(0) & "|" &
                    rg(1) & "|" &
                    row("NomeFileEstrattoEMP") & "|" &
                    row("Datae") & "|" &
                    vbCrLf
                i = i + 1
            Next

            ' CreateDirectory does nothing when the folder already exists.
            strPath = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\OK_Geo\TEMP\"
            IO.Directory.CreateDirectory(strPath)
            ' False overwrites any earlier list, and ASCII encoding turns characters outside that
            ' range into question marks.
            My.Computer.FileSystem.WriteAllText(strPath & "ELENCO_LIBRETTI.TXT", str, False, Encoding.ASCII)
            Return dtmp2

        Catch ex As Exception
            Debug.Print("Errore nella routine Elenco_Libretti_TXT")

        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Finds the arch2 rows whose IDLibretto equals NumeroLibretto and writes their stored columns
    ''' into separate fixed-name files, then exports the points through CombineLibretto. Other rows
    ''' are skipped, and the returned table holds only the ConfigureDTlib columns.
    ''' </summary>
    Public Function ESPORTA_TUTTO() As DataTable
        Dim i As Integer = 1
        Dim str, strpath As String
        Try
            Dim dttmp As DataTable = GetDataTable("SELECT Anno, Protocollo, Nomedat, Stato, Natura, dat, agg, sur, Diagnostici, NomeFileEstrattoEMP, Datae, IDLibretto FROM arch2 ORDER BY Anno ASC, CAST(Protocollo AS int) ASC")
            Dim dtmp2 As New DataTable
            dtmp2 = ConfigureDTlib(dtmp2)
            For Each row As DataRow In dttmp.Rows
                ' The folder is computed and created on every row, before the match test.
                strpath = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\OK_Geo\TEMP\"
                IO.Directory.CreateDirectory(strpath)
                ' Each matching row overwrites the same files, so if several rows share the id the
                ' last one wins.
                If NumeroLibretto = row("IDLibretto") Then
                    ' A NULL column is written as an empty file.
                    str = row("dat").ToString
                    My.Computer.FileSystem.WriteAllText(strpath & "ESPORTA_LIBRETTO.TXT", str, False, Encoding.ASCII)
                    str = row("agg").ToString
                    My.Computer.FileSystem.WriteAllText(strpath & "ESPORTA_PROPOSTA.TXT", str, False, Encoding.ASCII)
                    str = row("sur").ToString
                    My.Computer.FileSystem.WriteAllText(strpath & "ESPORTA_SUR.TXT", str, False, Encoding.ASCII)
                    str = row("Diagnostici").ToString
                    ' Each tilde in the stored text becomes a CRLF line break in the file.
                    str = Replace(str, "~", vbCrLf)
                    My.Computer.FileSystem.WriteAllText(strpath & "ESPORTA_ELABORAZIONE.TXT", str, False, Encoding.ASCII)
                    str = row("NomeFileEstrattoEMP").ToString
                    My.Computer.FileSystem.WriteAllText(strpath & "ASSOCIA_ESTRATTO.TXT", str, False, Encoding.ASCII)
                    ' Val turns NumeroLibretto into a number before it is passed as the Integer
                    ' id.
                    CombineLibretto(Val(NumeroLibretto))

                End If
            Next

            Return dtmp2

        Catch ex As Exception
            Debug.Print("Errore nella routine ESPORTA_TUTTO")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds ten columns of the default String type in a fixed order and returns the same table
    ''' instance. A second call on the same table would throw on the duplicate names.
    ''' </summary>
    Private Function ConfigureDTlib(dtm As DataTable) As DataTable
        Dim col As DataColumn
        col = New DataColumn
        col.ColumnName = "Anno"
        dtm.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "Protocollo"
        dtm.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "Natura"
        dtm.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "Stato"
        dtm.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "Tecnico"
        dtm.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "Comune"
        dtm.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "Foglio"
        dtm.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "Proposta"
        dtm.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "Entità"
        dtm.Columns.Add(col)
        col = New DataColumn
        col.ColumnName = "IDLibretto"
        dtm.Columns.Add(col)
        Return dtm

    End Function

    ''' <summary>
    ''' Returns the fifth pipe field of the first line, so 'a|b|c|d|e|f' gives e. A short line or a
    ''' Nothing input is logged and gives Nothing.
    ''' </summary>
    Private Function GetFoglio(dat As String) As String
        Try
            Dim str() As String = dat.Split(Chr(13))
            Dim ln() As String = str.First.Split("|")
            Return ln(4).ToString()

        Catch ex As Exception
            Debug.Print(" Errore nella routine GetFoglio" + ex.Message)

        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' The next id comes from the current maximum, so it has to be read just before the row that
    ''' uses it is inserted, as AddLibretto does.
    ''' </summary>
    Public Function GetLibLastId() As Integer
        Dim sql As String = "Select MAX(IDLibretto) FROM arch2"
        Dim dt As DataTable = GetDataTable(sql)
        ' With a highest id of 41 this returns 42; an empty archive gives NULL, and so id 1.
        If IsDBNull(dt.Rows(0).Item(0)) Then Return 1
        ' The Object value is added to 1 through late binding and narrowed to Integer on return.
        Return dt.Rows(0).Item(0) + 1

    End Function

    ''' <summary>
    ''' Reads a record from IMPORTA_LIBRETTO.TXT and a name from ASSOCIA_ESTRATTO.TXT and inserts
    ''' them as a new arch2 row with the next IDLibretto. The file reads sit outside the Try, so a
    ''' missing file throws to the caller instead of returning False.
    ''' </summary>
    Public Function AddLibretto()
        Dim strPath As String = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\OK_Geo\TEMP\"
        IO.Directory.CreateDirectory(strPath)
        Dim Libretto As String = My.Computer.FileSystem.ReadAllText(strPath & "IMPORTA_LIBRETTO.TXT")

        Dim rg As Object = Split(Libretto, vbCrLf)
        ' Field 1 of the first line supplies the year and the name prefix, and field 2 the
        ' protocol.
        Dim rg0 As Object = Split(rg(0), "|")
        Dim pdf As String = My.Computer.FileSystem.ReadAllText(strPath & "ASSOCIA_ESTRATTO.TXT")
        pdf = UCase(pdf)
        ' An empty file stores N in both extract-name columns.
        If pdf = "" Then pdf = "N"
        Try
            Dim dizionario As New Dictionary(Of String, String)
            ' Mid counts from 1: a field ABCD2023 gives 2023 here and 23 for the Mid(…, 7, 2)
            ' below.
            dizionario.Add("Anno", Mid(rg0(1), 5, 4))
            dizionario.Add("Protocollo", rg0(2))
            dizionario.Add("Stato", "I")
            dizionario.Add("Natura", "S")
            dizionario.Add("dat", Libretto)
            dizionario.Add("Versw", 1000)
            ' In a custom format, '/' stands for the current culture's date separator, so the
            ' stored text depends on the machine's settings.
            dizionario.Add("Datae", Date.Now.ToString("dd/MM/yyyy HH:mm:ss"))
            dizionario.Add("Nomedat", Mid(rg0(1), 7, 2) & rg0(2))
            dizionario.Add("IDLibretto", GetLibLastId())
            dizionario.Add("NomeFileEstrattoEMP", pdf)
            dizionario.Add("NomeFileEstrattoPNG", pdf)
            dizionario.Add("EstrattoAssociato", "1")
            ' Insert reports its own failure with a message box and returns False without
            ' throwing; this function then returns False too.
            If Not Insert("arch2", dizionario) Then Return False

        Catch
            Return False
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Copies the EstrattoAssociato, sur, agg and NatCalc values saved in tmp by CopiaLibretto back
    ''' onto the matching arch2 row. If no tmp row matches, Rows(0) throws.
    ''' </summary>
    Public Function RestoreProposta(Libretto As String, Optional Natura As String = "S") As Boolean
        Dim tmp As DataTable
        ' Year and protocol must pass NumeroSql, which throws on non-numbers, before they go in
        ' unquoted. The nature is upper-cased and its quotes are doubled.
        Dim where As String = "WHERE Anno=" + NumeroSql(getAnno(Libretto)) + " AND Protocollo=" + NumeroSql(getProtocollo(Libretto)) + " AND Natura='" + Replace(UCase(Natura), "'", "''") + "'"
        Dim sql As String = "SELECT * FROM tmp " + where
        tmp = GetDataTable(sql)
        Dim New_dizionario As New Dictionary(Of String, String)
        New_dizionario.Add("EstrattoAssociato", tmp.Rows(0).Item("EstrattoAssociato").ToString)
        New_dizionario.Add("sur", tmp.Rows(0).Item("sur").ToString)
        New_dizionario.Add("agg", tmp.Rows(0).Item("agg").ToString)
        New_dizionario.Add("NatCalc", tmp.Rows(0).Item("NatCalc").ToString)
        ' This condition starts with WHERE, which Update strips before adding its own.
        Return Update("arch2", New_dizionario, where)

    End Function

    ''' <summary>
    ''' Deletes the rows in the named table that match the record's year, protocol and nature. The
    ''' row count converts to Boolean, so deleting nothing returns False.
    ''' </summary>
    Public Function deleteLibretto(Tabella As String, Libretto As String, Optional Natura As String = "S") As Boolean
        Dim where As String = "WHERE Anno=" + NumeroSql(getAnno(Libretto)) + " AND Protocollo=" + NumeroSql(getProtocollo(Libretto)) + " AND Natura='" + Replace(UCase(Natura), "'", "''") + "'"
        Dim sql As String = "DELETE FROM " + Tabella & " " + where
        Return ExecuteNonQuery(sql)

    End Function

    ''' <summary>
    ''' Makes sure tmp exists with arch2's layout, then appends the matching rows. Rows already in
    ''' tmp stay, which is why updateLibretto deletes them first.
    ''' </summary>
    Public Function CopiaLibretto(Libretto As String, Optional Natura As String = "S") As Boolean
        copyTable("arch2", "tmp")
        Dim where As String = "WHERE Anno=" + NumeroSql(getAnno(Libretto)) + " AND Protocollo=" + NumeroSql(getProtocollo(Libretto)) + " AND Natura='" + Replace(UCase(Natura), "'", "''") + "'"
        Return CopyDataFromTable("arch2", "tmp", where)

    End Function
    ''' <summary>
    ''' With TieniProposta set, the current row is first saved into tmp, replacing any older copy,
    ''' so RestoreProposta can bring back its proposal columns. The row is then updated in place
    ''' with the new text and Stato I, and any exception gives False.
    ''' </summary>
    Public Function updateLibretto(Libretto As String, Optional TieniProposta As Boolean = False, Optional Natura As String = "S") As Boolean
        Try
            If TieniProposta Then
                deleteLibretto("tmp", Libretto, Natura)
                CopiaLibretto(Libretto, Natura)
            End If

            Dim dizionario As New Dictionary(Of String, String)
            dizionario.Add("Anno", getAnno(Libretto))
            dizionario.Add("Protocollo", getProtocollo(Libretto))
            dizionario.Add("Stato", "I")
            dizionario.Add("Natura", UCase(Natura))
            ' Every LF becomes CRLF, so text that already uses CRLF ends up with CR CR LF.
            dizionario.Add("dat", Libretto.Replace(vbLf, vbCrLf))
            ' Has no WHERE prefix, because Update adds it.
            Dim where As String = "Anno=" + NumeroSql(getAnno(Libretto)) + " AND Protocollo=" + NumeroSql(getProtocollo(Libretto)) + " And Natura ='" + Replace(UCase(Natura), "'", "''") + "'"
            Return Update("arch2", dizionario, where)

        Catch ex As Exception
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Starts an external program with the year, protocol and upper-cased nature as space-separated
    ''' arguments and waits for it to exit. The runas verb asks for elevation; a refusal or a
    ''' missing program makes Process.Start throw, and the method then just returns.
    ''' </summary>
    Private Sub WriteAndSave(Anno As String, Protocollo As String, Natura As String)
        Try
            Dim StartInfo As New ProcessStartInfo
            Dim proc As Process
            Dim exepath As String = "C:\PREGEO\EXE\Elab.exe"
            With StartInfo
                .UseShellExecute = True
                .FileName = exepath
                .Arguments = " " + Anno + " " + Protocollo + " " + UCase(Natura)
                .WindowStyle = ProcessWindowStyle.Normal
                .Verb = "runas"
            End With
            proc = Process.Start(StartInfo)
            proc.WaitForExit()

        Catch
            Exit Sub

        End Try

    End Sub
    ''' <summary>
    ''' Returns the last four characters of field 1 of the first line; a field shorter than four
    ''' characters makes Substring throw.
    ''' </summary>
    Private Function getAnno(Libretto As String) As String
        Dim rg() As String = Libretto.Split(Chr(13))
        Dim rg0() As String = rg(0).Split("|")
        Return rg0(1).Substring(rg0(1).Length - 4, 4)

    End Function

    ''' <summary>
    ''' Checks that the text parses as a decimal in the invariant culture (2020 and 15.5 pass, 15,5
    ''' fails) and returns the original text unchanged for the caller to embed.
    ''' </summary>
    Private Function NumeroSql(valore As String) As String
        Dim numero As Decimal
        If Not Decimal.TryParse(valore, NumberStyles.Float, CultureInfo.InvariantCulture, numero) Then
            Throw New ArgumentException("Valore numerico non valido: " & valore)
        End If
        Return valore
    End Function

    ''' <summary>
    ''' Parses the first line the same way as getAnno and returns field 2 untrimmed.
    ''' </summary>
    Private Function getProtocollo(Libretto As String) As String
        Dim rg() As String = Libretto.Split(Chr(13))
        Dim rg0() As String = rg(0).Split("|")
        Return rg0(2)

    End Function

    Private Function getNatura(Libretto As String) As String
        Dim rg() As String = Libretto.Split(Chr(13))
        Dim rg0() As String = rg(0).Split("|")
        Return rg0(6)

    End Function

    ''' <summary>
    ''' True only when a matching arch2 row exists and the first one has Stato exactly I. Natura is
    ''' not upper-cased here, so a lower-case value matches only rows stored in lower case.
    ''' </summary>
    Public Function GetStatoLibretto(Libretto As String, Optional Natura As String = "S") As Boolean
        Dim sql As String = "SELECT * FROM arch2 WHERE Anno=" + NumeroSql(getAnno(Libretto)) + " AND Protocollo=" + NumeroSql(getProtocollo(Libretto)) + " AND Natura='" + Replace(Natura, "'", "''") + "'"
        Dim ritorno As Boolean = False
        Dim dt As DataTable = GetDataTable(sql)
        If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
            Dim stato As String = dt.Rows(0).Field(Of String)("Stato").ToString()
            If stato = "I" Then
                ' elaborazione iniziata
                ritorno = True
            End If
        End If
        Return ritorno

    End Function

    Public Function SalvaElaboraProposta() As Boolean
        Return False
    End Function

    ' Nuova versione database

    Public Function GetLibretto(IDLibretto As Integer) As DataTable
        Return GetDataTable("SELECT * FROM arch2 WHERE IDLibretto='" & IDLibretto & "'")

    End Function

    Public Function GetPointLibretto(IDLibretto As Integer) As DataTable
        ' Returns only the four point columns, in the order CombineLibretto writes them.
        Return GetDataTable("SELECT Punto, x, y, q FROM Punti WHERE IDLibretto='" & IDLibretto & "'")

    End Function
    Public Function GetVettori(IDLibretto As Integer) As DataTable
        Return GetDataTable("SELECT * FROM Vettori WHERE IDLibretto='" & IDLibretto & "'")

    End Function
    ''' <summary>
    ''' Sends the pending changes in dtm to arch2 through commands generated from the select, so
    ''' only rows that are not Unchanged are written. OverwriteChanges puts only key columns in the
    ''' generated WHERE, so a row changed elsewhere is overwritten instead of raising a concurrency
    ''' error. The Id shapes only the select and does not limit which rows of dtm are written.
    ''' </summary>
    Public Function updateLibretto(dtm As DataTable, Id As Integer) As Boolean

        Try
            Dim cn As New SQLiteConnection(dbConnectionString)
            cn.Open()
            Dim da As New SQLiteDataAdapter("SELECT * FROM arch2 WHERE IDLibretto='" & Id.ToString() & "'", cn)
            Dim cb As New SQLiteCommandBuilder(da)
            cb.ConflictOption = ConflictOption.OverwriteChanges
            da.Update(dtm)
            cn.Close()
            Return True
        Catch ex As DBConcurrencyException
            Dim msg As String
            msg = "Concurrency violation" + vbCrLf
            msg = msg & ex.Row(0)
            MessageBox.Show(msg)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Writes one IDLibretto's points to ESPORTA_PUNTI_ELABORATI.TXT. Commas become dots before
    ''' pipes become commas, so a row 1|12,5|3,0|0| ends up as 1,12.5,3.0,0, and decimals never
    ''' clash with the field separator.
    ''' </summary>
    Public Function CombineLibretto(Id As Integer) As List(Of LibrettoPregeo)
        Dim dt As DataTable = GetPointLibretto(Id)
        Dim result As String
        For Each row As DataRow In dt.Rows
            result = result & row("Punto") & "|" &
                row("x") & "|" &
                row("y") & "|" &
                row("q") & "|" &
                vbCrLf
        Next
        result = Replace(result, ",", ".")
        result = Replace(result, "|", ",")
        Dim strPath = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\OK_Geo\TEMP\"
        My.Computer.FileSystem.WriteAllText(strPath & "ESPORTA_PUNTI_ELABORATI.TXT", result, False, Encoding.ASCII)
    End Function


    ''' <summary>
    ''' Looks for the type-2 line whose field 1 equals numero and builds a point from it, or returns
    ''' Nothing. Lines of type 1 or 2 set Nat from their second-to-last field unless it is CS or
    ''' C.S., so a point described that way takes the last such value seen before it.
    ''' </summary>
    Private Function IsPoint(Libr As List(Of String), numero As String) As LibrettoPregeo
        Dim ritorno As New LibrettoPregeo
        Dim Nat As String = Nothing
        For Each row As String In Libr
            Dim ky As String() = row.Split("|")
            If ky(0) = "1" Or ky(0) = 2 Then
                If (UCase(ky(ky.Count - 2)) <> "CS" AndAlso UCase(ky(ky.Count - 2)) <> "C.S.") Then
                    Nat = UCase(ky(ky.Count - 2))
                End If

            End If
            If ky(0).Trim = "2" Then
                If ky(1) = numero Then
                    ritorno = ComponiPunto(row)
                    If ritorno.Descrizione.Equals("CS") Or ritorno.Descrizione.Equals("C.S.") Then
                        ritorno.Descrizione = UCase(Nat)
                    End If
                    Return ritorno
                End If

            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Picks the layout by field count minus two. With 6 fields, e.g. '2|P1|a|b|CS|', the point is
    ''' planimetric with height 0 and the description from field 4; with 8 fields the height comes
    ''' from field 5 and the description from field 6. Other counts give a blank point, and an error
    ''' gives Nothing.
    ''' </summary>
    Private Function ComponiPunto(Str As String) As LibrettoPregeo
        Try
            Dim ky = Str.Split("|")
            Dim Newpt As New LibrettoPregeo
            Select Case ky.Count - 2
                Case 4
                    Newpt.Nome = ky(1)
                    Newpt.Hp = 0.0
                    Newpt.PuntoPlan = True
                    Newpt.Descrizione = UCase(ky(4))
                Case 6
                    Newpt.Nome = ky(1)
                    Newpt.Hp = ky(5)
                    Newpt.Descrizione = UCase(ky(6))
            End Select
            Return Newpt
        Catch
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns the index of the first ArrayA element that occurs in ArrayB by exact string
    ''' equality, so {x, y} against {y} gives 1. No match also gives 0.
    ''' </summary>
    Private Function IndexArrayToArray(ArrayA As String(), ArrayB As String()) As Integer
        For i As Integer = 0 To ArrayA.Length - 1
            Dim FoundArray As String() = Array.FindAll(ArrayB, (Function(s) s.Equals(ArrayA(i))))
            If FoundArray.Length > 0 Then
                Return i
            End If
        Next

        Return 0
    End Function


    Private Function ComponiRiga7(row As String) As List(Of String)
        Dim ky = row.Split("|")

        Return Nothing
    End Function

    ''' <summary>
    ''' Takes the name from field 1, stores field 2 as y and field 3 as x; a line with fewer than
    ''' four fields throws.
    ''' </summary>
    Private Function getPuntoMappa(StrLinea As String) As LibrettoPregeo
        Dim ky() As String = StrLinea.Split("|")
        Dim ptm As New LibrettoPregeo
        ptm.Nome = ky(1)
        ptm.y = ky(2)
        ptm.x = ky(3)
        Return ptm
    End Function

End Class

End Namespace
