<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Progetti_SZ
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox18 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox14 = New System.Windows.Forms.TextBox()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox15 = New System.Windows.Forms.TextBox()
        Me.TextBox12 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TextBox16 = New System.Windows.Forms.TextBox()
        Me.TextBox17 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TextBox22 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBox23 = New System.Windows.Forms.TextBox()
        Me.Grd1 = New BaiqiSoft.GridControl.MstGrid()
        Me.Grd2 = New BaiqiSoft.GridControl.MstGrid()
        Me.Grd3 = New BaiqiSoft.GridControl.MstGrid()
        Me.Grd4 = New BaiqiSoft.GridControl.MstGrid()
        Me.Grd5 = New BaiqiSoft.GridControl.MstGrid()
        Me.Grd6 = New BaiqiSoft.GridControl.MstGrid()
        Me.Grd7 = New BaiqiSoft.GridControl.MstGrid()
        Me.Grd8 = New BaiqiSoft.GridControl.MstGrid()
        Me.CmdStampaScheda = New System.Windows.Forms.Button()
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
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(438, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Committente"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(556, 80)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(300, 21)
        Me.TextBox1.TabIndex = 5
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
        Me.ComboBox3.TabIndex = 7
        '
        'ComboBox2
        '
        Me.ComboBox2.Location = New System.Drawing.Point(188, 108)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(60, 21)
        Me.ComboBox2.TabIndex = 8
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
        Me.ComboBox5.TabIndex = 10
        '
        'ComboBox4
        '
        Me.ComboBox4.Location = New System.Drawing.Point(432, 108)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(60, 21)
        Me.ComboBox4.TabIndex = 11
        '
        'RadioButton4
        '
        Me.RadioButton4.Location = New System.Drawing.Point(500, 108)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(100, 21)
        Me.RadioButton4.TabIndex = 12
        Me.RadioButton4.Text = "Locazione"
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
        Me.TextBox2.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(238, 139)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Fine lavori prevista"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(356, 136)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(100, 21)
        Me.TextBox3.TabIndex = 16
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(464, 139)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "SLP totale"
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(582, 136)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(100, 21)
        Me.TextBox18.TabIndex = 18
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 167)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "Ricavi totali"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(130, 164)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(100, 21)
        Me.TextBox4.TabIndex = 20
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(238, 167)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "Costi totali"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(356, 164)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(100, 21)
        Me.TextBox5.TabIndex = 22
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(464, 167)
        Me.Label10.Name = "Label10"
        Me.Label10.Text = "Margine"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(582, 164)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(100, 21)
        Me.TextBox6.TabIndex = 24
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(690, 167)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "% Margine"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(768, 164)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(60, 21)
        Me.TextBox7.TabIndex = 26
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 195)
        Me.Label12.Name = "Label12"
        Me.Label12.Text = "Copertura O.F."
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(130, 192)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(100, 21)
        Me.TextBox10.TabIndex = 28
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(238, 195)
        Me.Label13.Name = "Label13"
        Me.Label13.Text = "Sui costi totali"
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(356, 192)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(100, 21)
        Me.TextBox13.TabIndex = 30
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(464, 195)
        Me.Label14.Name = "Label14"
        Me.Label14.Text = "Tot. mezzi propri"
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(582, 192)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(100, 21)
        Me.TextBox14.TabIndex = 32
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(690, 192)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(60, 21)
        Me.TextBox11.TabIndex = 33
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(12, 223)
        Me.Label15.Name = "Label15"
        Me.Label15.Text = "Banca"
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(130, 220)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(100, 21)
        Me.TextBox15.TabIndex = 35
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(238, 220)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(60, 21)
        Me.TextBox12.TabIndex = 36
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(306, 223)
        Me.Label16.Name = "Label16"
        Me.Label16.Text = "Totale"
        '
        'TextBox16
        '
        Me.TextBox16.Location = New System.Drawing.Point(424, 220)
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(100, 21)
        Me.TextBox16.TabIndex = 38
        '
        'TextBox17
        '
        Me.TextBox17.Location = New System.Drawing.Point(532, 220)
        Me.TextBox17.Name = "TextBox17"
        Me.TextBox17.Size = New System.Drawing.Size(60, 21)
        Me.TextBox17.TabIndex = 39
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(12, 251)
        Me.Label17.Name = "Label17"
        Me.Label17.Text = "Ricavi anno 1"
        '
        'TextBox22
        '
        Me.TextBox22.Location = New System.Drawing.Point(130, 248)
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.Size = New System.Drawing.Size(100, 21)
        Me.TextBox22.TabIndex = 41
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(238, 251)
        Me.Label18.Name = "Label18"
        Me.Label18.Text = "Ricavi anno 2"
        '
        'TextBox23
        '
        Me.TextBox23.Location = New System.Drawing.Point(356, 248)
        Me.TextBox23.Name = "TextBox23"
        Me.TextBox23.Size = New System.Drawing.Size(100, 21)
        Me.TextBox23.TabIndex = 43
        '
        'Grd1
        '
        Me.Grd1.ColCount = 8
        Me.Grd1.RowCount = 1
        Me.Grd1.Location = New System.Drawing.Point(12, 276)
        Me.Grd1.Name = "Grd1"
        Me.Grd1.Size = New System.Drawing.Size(460, 150)
        Me.Grd1.TabIndex = 44
        '
        'Grd2
        '
        Me.Grd2.ColCount = 8
        Me.Grd2.RowCount = 1
        Me.Grd2.Location = New System.Drawing.Point(480, 276)
        Me.Grd2.Name = "Grd2"
        Me.Grd2.Size = New System.Drawing.Size(460, 150)
        Me.Grd2.TabIndex = 45
        '
        'Grd3
        '
        Me.Grd3.ColCount = 8
        Me.Grd3.RowCount = 1
        Me.Grd3.Location = New System.Drawing.Point(12, 434)
        Me.Grd3.Name = "Grd3"
        Me.Grd3.Size = New System.Drawing.Size(460, 150)
        Me.Grd3.TabIndex = 46
        '
        'Grd4
        '
        Me.Grd4.ColCount = 8
        Me.Grd4.RowCount = 1
        Me.Grd4.Location = New System.Drawing.Point(480, 434)
        Me.Grd4.Name = "Grd4"
        Me.Grd4.Size = New System.Drawing.Size(460, 150)
        Me.Grd4.TabIndex = 47
        '
        'Grd5
        '
        Me.Grd5.ColCount = 8
        Me.Grd5.RowCount = 1
        Me.Grd5.Location = New System.Drawing.Point(12, 592)
        Me.Grd5.Name = "Grd5"
        Me.Grd5.Size = New System.Drawing.Size(460, 150)
        Me.Grd5.TabIndex = 48
        '
        'Grd6
        '
        Me.Grd6.ColCount = 8
        Me.Grd6.RowCount = 1
        Me.Grd6.Location = New System.Drawing.Point(480, 592)
        Me.Grd6.Name = "Grd6"
        Me.Grd6.Size = New System.Drawing.Size(460, 150)
        Me.Grd6.TabIndex = 49
        '
        'Grd7
        '
        Me.Grd7.ColCount = 8
        Me.Grd7.RowCount = 1
        Me.Grd7.Location = New System.Drawing.Point(12, 750)
        Me.Grd7.Name = "Grd7"
        Me.Grd7.Size = New System.Drawing.Size(460, 150)
        Me.Grd7.TabIndex = 50
        '
        'Grd8
        '
        Me.Grd8.ColCount = 13
        Me.Grd8.RowCount = 1
        Me.Grd8.Location = New System.Drawing.Point(480, 750)
        Me.Grd8.Name = "Grd8"
        Me.Grd8.Size = New System.Drawing.Size(460, 150)
        Me.Grd8.TabIndex = 51
        '
        'CmdStampaScheda
        '
        Me.CmdStampaScheda.Location = New System.Drawing.Point(820, 246)
        Me.CmdStampaScheda.Name = "CmdStampaScheda"
        Me.CmdStampaScheda.Size = New System.Drawing.Size(120, 23)
        Me.CmdStampaScheda.TabIndex = 60
        Me.CmdStampaScheda.Text = "Stampa scheda"
        Me.CmdStampaScheda.UseVisualStyleBackColor = True
        '
        'Frm_Progetti_SZ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(952, 700)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox3)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ComboBox5)
        Me.Controls.Add(Me.ComboBox4)
        Me.Controls.Add(Me.RadioButton4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextBox18)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.TextBox7)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.TextBox10)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TextBox13)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.TextBox14)
        Me.Controls.Add(Me.TextBox11)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.TextBox15)
        Me.Controls.Add(Me.TextBox12)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TextBox16)
        Me.Controls.Add(Me.TextBox17)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TextBox22)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.TextBox23)
        Me.Controls.Add(Me.Grd1)
        Me.Controls.Add(Me.Grd2)
        Me.Controls.Add(Me.Grd3)
        Me.Controls.Add(Me.Grd4)
        Me.Controls.Add(Me.Grd5)
        Me.Controls.Add(Me.Grd6)
        Me.Controls.Add(Me.Grd7)
        Me.Controls.Add(Me.Grd8)
        Me.Controls.Add(Me.CmdStampaScheda)
        Me.Name = "Frm_Progetti_SZ"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Progetti"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents Grd1 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents Grd2 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents Grd3 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents Grd4 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents Grd5 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents Grd6 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents Grd7 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents Grd8 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents CmdStampaScheda As System.Windows.Forms.Button
End Class
