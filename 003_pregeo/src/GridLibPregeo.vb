''' <summary>
''' Read-only grid with full-row selection that colours each row from its Stato cell while cells are
''' formatted, hides the IDLibretto column, and exposes the current row's IDLibretto as an integer.
''' </summary>
Public Class GridLibPregeo : Inherits DataGridView
        Public Sub New()
            ' Double buffering cuts flicker when rows are recoloured during repaint.
            Me.DoubleBuffered = True
            InitializeComponent()
        End Sub
    Public Sub InitializeComponent()
        Me.AllowUserToAddRows = False
        Me.AllowUserToDeleteRows = False
        Me.AllowUserToOrderColumns = True
        Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect

        Me.EditMode = DataGridViewEditMode.EditProgrammatically
        Me.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.ColumnHeader)
        Me.RowTemplate.MinimumHeight = 20

    End Sub
    Private Sub me_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles MyBase.CellFormatting
        ' If the Stato or IDLibretto column is missing, its lookup fails and the empty Catch
        ' swallows the error, so formatting continues unstyled.
        Try
            If e.ColumnIndex = Columns("Stato").Index Then
                If Not IsDBNull(e.Value) Then
                    ' Stato "I" turns the row aqua, any other non-null value turns it
                    ' yellow-green, and a null value leaves the colour unchanged.
                    If e.Value.ToString = "I" Then

                        StyleRowInsert(Rows(e.RowIndex))
                    Else
                        StyleRowElaborate(Rows(e.RowIndex))
                    End If
                End If
            ElseIf e.ColumnIndex = Columns("IDLibretto").Index Then
                ' The column is hidden the first time one of its cells is formatted.
                Columns(e.ColumnIndex).Visible = False
            End If
        Catch
        End Try
    End Sub
    Private Sub StyleRowInsert(row As DataGridViewRow)
        row.DefaultCellStyle.BackColor = Color.Aqua
    End Sub
    Private Sub StyleRowElaborate(row As DataGridViewRow)
        row.DefaultCellStyle.BackColor = Color.YellowGreen
    End Sub
    Private Sub StyleNormal(row As DataGridViewRow)
        row.DefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub StyleError(row As DataGridViewRow)
        row.DefaultCellStyle.ForeColor = Color.White
        row.DefaultCellStyle.BackColor = Color.Red
    End Sub
    Public ReadOnly Property IDLibretto As Integer
        Get
            ' Gives 0 when no row is current or the cell is empty; CInt still throws on text or
            ' DBNull.
            If CurrentRow IsNot Nothing AndAlso CurrentRow.Cells("IDLibretto").Value IsNot Nothing Then
                Return CInt(CurrentRow.Cells("IDLibretto").Value)
            End If
            Return 0
        End Get
    End Property

End Class
