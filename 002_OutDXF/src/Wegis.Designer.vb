<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wegis
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Wegis))
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ListaElle = New System.Windows.Forms.ListBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Misurate = New System.Windows.Forms.ListBox()
        Me.ListBox3 = New System.Windows.Forms.ListBox()
        Me.ListBox6 = New System.Windows.Forms.ListBox()
        Me.ListaEntita = New System.Windows.Forms.ListBox()
        Me.ListaCase = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListaLayer = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(12, 12)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(148, 225)
        Me.ListBox1.TabIndex = 0
        Me.ListBox1.Visible = False
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(129, 187)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(542, 77)
        Me.Label7.TabIndex = 43
        Me.Label7.Text = "Attendere, prego...."
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label7.Visible = False
        '
        'ListaElle
        '
        Me.ListaElle.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListaElle.FormattingEnabled = True
        Me.ListaElle.ItemHeight = 14
        Me.ListaElle.Location = New System.Drawing.Point(306, 12)
        Me.ListaElle.Name = "ListaElle"
        Me.ListaElle.Size = New System.Drawing.Size(494, 116)
        Me.ListaElle.TabIndex = 56
        Me.ListaElle.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(180, 139)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(438, 20)
        Me.TextBox1.TabIndex = 57
        '
        'Misurate
        '
        Me.Misurate.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Misurate.FormattingEnabled = True
        Me.Misurate.ItemHeight = 14
        Me.Misurate.Location = New System.Drawing.Point(677, 134)
        Me.Misurate.Name = "Misurate"
        Me.Misurate.Size = New System.Drawing.Size(118, 116)
        Me.Misurate.Sorted = True
        Me.Misurate.TabIndex = 58
        Me.Misurate.Visible = False
        '
        'ListBox3
        '
        Me.ListBox3.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox3.FormattingEnabled = True
        Me.ListBox3.ItemHeight = 14
        Me.ListBox3.Location = New System.Drawing.Point(306, 267)
        Me.ListBox3.Name = "ListBox3"
        Me.ListBox3.Size = New System.Drawing.Size(236, 88)
        Me.ListBox3.TabIndex = 59
        Me.ListBox3.Visible = False
        '
        'ListBox6
        '
        Me.ListBox6.FormattingEnabled = True
        Me.ListBox6.Location = New System.Drawing.Point(476, 12)
        Me.ListBox6.Name = "ListBox6"
        Me.ListBox6.Size = New System.Drawing.Size(195, 121)
        Me.ListBox6.TabIndex = 60
        Me.ListBox6.Visible = False
        '
        'ListaEntita
        '
        Me.ListaEntita.FormattingEnabled = True
        Me.ListaEntita.Location = New System.Drawing.Point(548, 286)
        Me.ListaEntita.Name = "ListaEntita"
        Me.ListaEntita.Size = New System.Drawing.Size(92, 69)
        Me.ListaEntita.TabIndex = 61
        Me.ListaEntita.Visible = False
        '
        'ListaCase
        '
        Me.ListaCase.FormattingEnabled = True
        Me.ListaCase.Location = New System.Drawing.Point(12, 273)
        Me.ListaCase.Name = "ListaCase"
        Me.ListaCase.Size = New System.Drawing.Size(253, 82)
        Me.ListaCase.TabIndex = 62
        Me.ListaCase.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(705, 286)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 63
        Me.Label1.Text = "Label1"
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(705, 316)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 64
        Me.Label2.Text = "Label2"
        Me.Label2.Visible = False
        '
        'ListaLayer
        '
        Me.ListaLayer.FormattingEnabled = True
        Me.ListaLayer.Location = New System.Drawing.Point(318, 361)
        Me.ListaLayer.Name = "ListaLayer"
        Me.ListaLayer.Size = New System.Drawing.Size(88, 56)
        Me.ListaLayer.TabIndex = 65
        Me.ListaLayer.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(705, 372)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 67
        Me.Label3.Text = "Label3"
        Me.Label3.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(705, 342)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.TabIndex = 66
        Me.Label4.Text = "Label4"
        Me.Label4.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ListaLayer)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListaCase)
        Me.Controls.Add(Me.ListaEntita)
        Me.Controls.Add(Me.ListBox6)
        Me.Controls.Add(Me.ListBox3)
        Me.Controls.Add(Me.Misurate)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.ListaElle)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.ListBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "OutDXF"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents Label7 As Label
    Friend WithEvents ListaElle As ListBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Misurate As ListBox
    Friend WithEvents ListBox3 As ListBox
    Friend WithEvents ListBox6 As ListBox
    Friend WithEvents ListaEntita As ListBox
    Friend WithEvents ListaCase As ListBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ListaLayer As ListBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
End Class
