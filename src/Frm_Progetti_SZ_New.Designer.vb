<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Progetti_SZ_New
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
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Grd1 = New BaiqiSoft.GridControl.MstGrid()
        Me.Grd2 = New BaiqiSoft.GridControl.MstGrid()
        Me.Grd8 = New BaiqiSoft.GridControl.MstGrid()
        Me.Grd9 = New BaiqiSoft.GridControl.MstGrid()
        Me.SuspendLayout()
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = New System.Drawing.Bitmap(200, 60)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(200, 60)
        Me.PictureBox2.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = New System.Drawing.Bitmap(200, 60)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.Location = New System.Drawing.Point(220, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(200, 60)
        Me.PictureBox1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 83)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Commessa"
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(130, 80)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(300, 21)
        Me.ComboBox1.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 111)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Budget inizio"
        '
        'ComboBox3
        '
        Me.ComboBox3.Location = New System.Drawing.Point(130, 108)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(50, 21)
        Me.ComboBox3.TabIndex = 5
        '
        'ComboBox2
        '
        Me.ComboBox2.Location = New System.Drawing.Point(188, 108)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(60, 21)
        Me.ComboBox2.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(256, 111)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Budget aggiorn."
        '
        'ComboBox5
        '
        Me.ComboBox5.Location = New System.Drawing.Point(374, 108)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(50, 21)
        Me.ComboBox5.TabIndex = 8
        '
        'ComboBox4
        '
        Me.ComboBox4.Location = New System.Drawing.Point(432, 108)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(60, 21)
        Me.ComboBox4.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 139)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "Inizio lavori"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(130, 136)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(100, 21)
        Me.TextBox2.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(238, 139)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Importo annuo"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(356, 136)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(100, 21)
        Me.TextBox6.TabIndex = 13
        '
        'Grd1
        '
        Me.Grd1.ColCount = 8
        Me.Grd1.RowCount = 1
        Me.Grd1.Location = New System.Drawing.Point(12, 164)
        Me.Grd1.Name = "Grd1"
        Me.Grd1.Size = New System.Drawing.Size(460, 150)
        Me.Grd1.TabIndex = 14
        '
        'Grd2
        '
        Me.Grd2.ColCount = 8
        Me.Grd2.RowCount = 1
        Me.Grd2.Location = New System.Drawing.Point(480, 164)
        Me.Grd2.Name = "Grd2"
        Me.Grd2.Size = New System.Drawing.Size(460, 150)
        Me.Grd2.TabIndex = 15
        '
        'Grd8
        '
        Me.Grd8.ColCount = 13
        Me.Grd8.RowCount = 1
        Me.Grd8.Location = New System.Drawing.Point(12, 322)
        Me.Grd8.Name = "Grd8"
        Me.Grd8.Size = New System.Drawing.Size(460, 150)
        Me.Grd8.TabIndex = 16
        '
        'Grd9
        '
        Me.Grd9.ColCount = 13
        Me.Grd9.RowCount = 1
        Me.Grd9.Location = New System.Drawing.Point(480, 322)
        Me.Grd9.Name = "Grd9"
        Me.Grd9.Size = New System.Drawing.Size(460, 150)
        Me.Grd9.TabIndex = 17
        '
        'Frm_Progetti_SZ_New
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(952, 484)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox3)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ComboBox5)
        Me.Controls.Add(Me.ComboBox4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.Grd1)
        Me.Controls.Add(Me.Grd2)
        Me.Controls.Add(Me.Grd8)
        Me.Controls.Add(Me.Grd9)
        Me.Name = "Frm_Progetti_SZ_New"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Progetti"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Grd1 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents Grd2 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents Grd8 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents Grd9 As BaiqiSoft.GridControl.MstGrid
End Class
