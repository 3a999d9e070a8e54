Partial Class Frm_BCoStorico
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata mediante Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_BCoStorico))
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ListView3 = New System.Windows.Forms.ListView()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ListView4 = New System.Windows.Forms.ListView()
        Me.ListView5 = New System.Windows.Forms.ListView()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ComboBoxMeseFine = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ComboBoxMeseInizio = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.RadioButtonPerMese = New System.Windows.Forms.RadioButton()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.TextBoxImporto = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBoxDataFine = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBoxDataInizio = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.RadioButtonPerData = New System.Windows.Forms.RadioButton()
        Me.ComboBoxPercIVA = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBoxSpostaMesi = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ComboBoxManFin = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBoxDescrizione = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBoxCliFor = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TextBoxPdCNew = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.ComboBoxModificaAC = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.ComboBoxModificaAF = New System.Windows.Forms.ComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ComboBoxModificaMF = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.TextBoxImportoTempi = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.ComboBoxConsuntiva = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.CmdManFin = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.CmdPdCCancella = New System.Windows.Forms.Button()
        Me.CmdPdcNew = New System.Windows.Forms.Button()
        Me.CmdRinuncia = New System.Windows.Forms.Button()
        Me.CmdSalva = New System.Windows.Forms.Button()
        Me.CmdDuplica = New System.Windows.Forms.Button()
        Me.CmdModifica = New System.Windows.Forms.Button()
        Me.CmdCancella = New System.Windows.Forms.Button()
        Me.CmdNuovo = New System.Windows.Forms.Button()
        Me.CmdFine = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComboBox2
        '
        Me.ComboBox2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBox2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox2.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBox2.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(315, 51)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(119, 22)
        Me.ComboBox2.Sorted = True
        Me.ComboBox2.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(245, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 13)
        Me.Label2.TabIndex = 61
        Me.Label2.Text = "Commessa ......."
        '
        'ComboBox1
        '
        Me.ComboBox1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox1.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(69, 54)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox1.Sorted = True
        Me.ComboBox1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 59
        Me.Label1.Text = "Azienda ......."
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ListView1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListView1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.MediumBlue
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(4, 95)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(952, 272)
        Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView1.TabIndex = 4
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ComboBox3
        '
        Me.ComboBox3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBox3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox3.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBox3.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Location = New System.Drawing.Point(493, 51)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(90, 22)
        Me.ComboBox3.Sorted = True
        Me.ComboBox3.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(444, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 64
        Me.Label3.Text = "Anno ......."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(7, 77)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 15)
        Me.Label4.TabIndex = 66
        Me.Label4.Text = "Conti:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(4, 375)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 15)
        Me.Label5.TabIndex = 68
        Me.Label5.Text = "Voci:"
        '
        'ListView2
        '
        Me.ListView2.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ListView2.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListView2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView2.ForeColor = System.Drawing.Color.MediumBlue
        Me.ListView2.FullRowSelect = True
        Me.ListView2.GridLines = True
        Me.ListView2.HideSelection = False
        Me.ListView2.Location = New System.Drawing.Point(1, 393)
        Me.ListView2.MultiSelect = False
        Me.ListView2.Name = "ListView2"
        Me.ListView2.ShowItemToolTips = True
        Me.ListView2.Size = New System.Drawing.Size(558, 237)
        Me.ListView2.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView2.TabIndex = 5
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(565, 375)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 15)
        Me.Label6.TabIndex = 70
        Me.Label6.Text = "Tempi:"
        '
        'ListView3
        '
        Me.ListView3.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ListView3.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListView3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView3.ForeColor = System.Drawing.Color.MediumBlue
        Me.ListView3.FullRowSelect = True
        Me.ListView3.GridLines = True
        Me.ListView3.HideSelection = False
        Me.ListView3.Location = New System.Drawing.Point(565, 393)
        Me.ListView3.MultiSelect = False
        Me.ListView3.Name = "ListView3"
        Me.ListView3.Size = New System.Drawing.Size(391, 237)
        Me.ListView3.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView3.TabIndex = 69
        Me.ListView3.UseCompatibleStateImageBehavior = False
        Me.ListView3.View = System.Windows.Forms.View.Details
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(967, 69)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(222, 15)
        Me.Label7.TabIndex = 72
        Me.Label7.Text = "Movimenti contabili da associare:"
        '
        'ListView4
        '
        Me.ListView4.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ListView4.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListView4.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView4.ForeColor = System.Drawing.Color.MediumBlue
        Me.ListView4.FullRowSelect = True
        Me.ListView4.GridLines = True
        Me.ListView4.HideSelection = False
        Me.ListView4.Location = New System.Drawing.Point(964, 95)
        Me.ListView4.Name = "ListView4"
        Me.ListView4.Size = New System.Drawing.Size(691, 272)
        Me.ListView4.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView4.TabIndex = 71
        Me.ListView4.UseCompatibleStateImageBehavior = False
        Me.ListView4.View = System.Windows.Forms.View.Details
        '
        'ListView5
        '
        Me.ListView5.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ListView5.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListView5.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView5.ForeColor = System.Drawing.Color.MediumBlue
        Me.ListView5.FullRowSelect = True
        Me.ListView5.GridLines = True
        Me.ListView5.HideSelection = False
        Me.ListView5.Location = New System.Drawing.Point(964, 406)
        Me.ListView5.Name = "ListView5"
        Me.ListView5.Size = New System.Drawing.Size(691, 339)
        Me.ListView5.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView5.TabIndex = 74
        Me.ListView5.UseCompatibleStateImageBehavior = False
        Me.ListView5.View = System.Windows.Forms.View.Details
        '
        'Button1
        '
        Me.Button1.Enabled = False
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Location = New System.Drawing.Point(1269, 373)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(115, 27)
        Me.Button1.TabIndex = 75
        Me.Button1.Text = "Seleziona tutto"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(966, 385)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(193, 15)
        Me.Label8.TabIndex = 76
        Me.Label8.Text = "Movimenti contabili associati"
        '
        'Button2
        '
        Me.Button2.Enabled = False
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Location = New System.Drawing.Point(1390, 373)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(115, 27)
        Me.Button2.TabIndex = 77
        Me.Button2.Text = "Deseleziona"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Enabled = False
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Location = New System.Drawing.Point(1540, 373)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(115, 27)
        Me.Button4.TabIndex = 78
        Me.Button4.Text = "Associa righe"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Enabled = False
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Location = New System.Drawing.Point(964, 751)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(142, 27)
        Me.Button5.TabIndex = 79
        Me.Button5.Text = "Sgancia righe"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Enabled = False
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Location = New System.Drawing.Point(1112, 751)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(142, 27)
        Me.Button6.TabIndex = 80
        Me.Button6.Text = "Sgancia tutte le righe"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ComboBoxMeseFine)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.ComboBoxMeseInizio)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.RadioButtonPerMese)
        Me.GroupBox1.Controls.Add(Me.Button12)
        Me.GroupBox1.Controls.Add(Me.TextBoxImporto)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.TextBoxDataFine)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.TextBoxDataInizio)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.RadioButtonPerData)
        Me.GroupBox1.Controls.Add(Me.ComboBoxPercIVA)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.TextBoxSpostaMesi)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.ComboBoxManFin)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.TextBoxDescrizione)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.TextBoxCliFor)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Enabled = False
        Me.GroupBox1.Location = New System.Drawing.Point(1, 666)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(557, 154)
        Me.GroupBox1.TabIndex = 87
        Me.GroupBox1.TabStop = False
        '
        'ComboBoxMeseFine
        '
        Me.ComboBoxMeseFine.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBoxMeseFine.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxMeseFine.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBoxMeseFine.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxMeseFine.FormattingEnabled = True
        Me.ComboBoxMeseFine.Location = New System.Drawing.Point(501, 67)
        Me.ComboBoxMeseFine.Name = "ComboBoxMeseFine"
        Me.ComboBoxMeseFine.Size = New System.Drawing.Size(50, 22)
        Me.ComboBoxMeseFine.TabIndex = 175
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(440, 72)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(59, 13)
        Me.Label17.TabIndex = 176
        Me.Label17.Text = "Mese inizio"
        '
        'ComboBoxMeseInizio
        '
        Me.ComboBoxMeseInizio.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBoxMeseInizio.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxMeseInizio.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBoxMeseInizio.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxMeseInizio.FormattingEnabled = True
        Me.ComboBoxMeseInizio.Location = New System.Drawing.Point(501, 43)
        Me.ComboBoxMeseInizio.Name = "ComboBoxMeseInizio"
        Me.ComboBoxMeseInizio.Size = New System.Drawing.Size(50, 22)
        Me.ComboBoxMeseInizio.TabIndex = 173
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(440, 48)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(59, 13)
        Me.Label16.TabIndex = 174
        Me.Label16.Text = "Mese inizio"
        '
        'RadioButtonPerMese
        '
        Me.RadioButtonPerMese.AutoSize = True
        Me.RadioButtonPerMese.Checked = True
        Me.RadioButtonPerMese.Location = New System.Drawing.Point(443, 20)
        Me.RadioButtonPerMese.Name = "RadioButtonPerMese"
        Me.RadioButtonPerMese.Size = New System.Drawing.Size(69, 17)
        Me.RadioButtonPerMese.TabIndex = 172
        Me.RadioButtonPerMese.TabStop = True
        Me.RadioButtonPerMese.Text = "Per mese"
        Me.RadioButtonPerMese.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button12.ForeColor = System.Drawing.Color.Red
        Me.Button12.Location = New System.Drawing.Point(464, 119)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(87, 27)
        Me.Button12.TabIndex = 171
        Me.Button12.Text = "Genera"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'TextBoxImporto
        '
        Me.TextBoxImporto.Location = New System.Drawing.Point(84, 126)
        Me.TextBoxImporto.Name = "TextBoxImporto"
        Me.TextBoxImporto.Size = New System.Drawing.Size(94, 20)
        Me.TextBoxImporto.TabIndex = 163
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(11, 129)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(143, 17)
        Me.Label15.TabIndex = 170
        Me.Label15.Text = "Importo .................."
        '
        'TextBoxDataFine
        '
        Me.TextBoxDataFine.Enabled = False
        Me.TextBoxDataFine.Location = New System.Drawing.Point(363, 69)
        Me.TextBoxDataFine.Name = "TextBoxDataFine"
        Me.TextBoxDataFine.Size = New System.Drawing.Size(65, 20)
        Me.TextBoxDataFine.TabIndex = 167
        '
        'Label14
        '
        Me.Label14.Enabled = False
        Me.Label14.Location = New System.Drawing.Point(301, 72)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(143, 17)
        Me.Label14.TabIndex = 168
        Me.Label14.Text = "Data fine .................."
        '
        'TextBoxDataInizio
        '
        Me.TextBoxDataInizio.Enabled = False
        Me.TextBoxDataInizio.Location = New System.Drawing.Point(363, 46)
        Me.TextBoxDataInizio.Name = "TextBoxDataInizio"
        Me.TextBoxDataInizio.Size = New System.Drawing.Size(65, 20)
        Me.TextBoxDataInizio.TabIndex = 165
        '
        'Label13
        '
        Me.Label13.Enabled = False
        Me.Label13.Location = New System.Drawing.Point(301, 49)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(143, 17)
        Me.Label13.TabIndex = 166
        Me.Label13.Text = "Data inizio .................."
        '
        'RadioButtonPerData
        '
        Me.RadioButtonPerData.AutoSize = True
        Me.RadioButtonPerData.Location = New System.Drawing.Point(301, 20)
        Me.RadioButtonPerData.Name = "RadioButtonPerData"
        Me.RadioButtonPerData.Size = New System.Drawing.Size(65, 17)
        Me.RadioButtonPerData.TabIndex = 164
        Me.RadioButtonPerData.Text = "Per data"
        Me.RadioButtonPerData.UseVisualStyleBackColor = True
        '
        'ComboBoxPercIVA
        '
        Me.ComboBoxPercIVA.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBoxPercIVA.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxPercIVA.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBoxPercIVA.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxPercIVA.FormattingEnabled = True
        Me.ComboBoxPercIVA.Location = New System.Drawing.Point(84, 100)
        Me.ComboBoxPercIVA.Name = "ComboBoxPercIVA"
        Me.ComboBoxPercIVA.Size = New System.Drawing.Size(74, 22)
        Me.ComboBoxPercIVA.TabIndex = 162
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(10, 102)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(131, 13)
        Me.Label12.TabIndex = 163
        Me.Label12.Text = "% IVA ..............................."
        '
        'TextBoxSpostaMesi
        '
        Me.TextBoxSpostaMesi.Location = New System.Drawing.Point(268, 72)
        Me.TextBoxSpostaMesi.Name = "TextBoxSpostaMesi"
        Me.TextBoxSpostaMesi.Size = New System.Drawing.Size(27, 20)
        Me.TextBoxSpostaMesi.TabIndex = 160
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(152, 75)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(143, 17)
        Me.Label11.TabIndex = 161
        Me.Label11.Text = "Sposta mesi .................."
        '
        'ComboBoxManFin
        '
        Me.ComboBoxManFin.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBoxManFin.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxManFin.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBoxManFin.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxManFin.FormattingEnabled = True
        Me.ComboBoxManFin.Location = New System.Drawing.Point(85, 72)
        Me.ComboBoxManFin.Name = "ComboBoxManFin"
        Me.ComboBoxManFin.Size = New System.Drawing.Size(50, 22)
        Me.ComboBoxManFin.TabIndex = 158
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 75)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(123, 13)
        Me.Label10.TabIndex = 159
        Me.Label10.Text = "Man. Fin. ......................."
        '
        'TextBoxDescrizione
        '
        Me.TextBoxDescrizione.Location = New System.Drawing.Point(84, 45)
        Me.TextBoxDescrizione.Name = "TextBoxDescrizione"
        Me.TextBoxDescrizione.Size = New System.Drawing.Size(211, 20)
        Me.TextBoxDescrizione.TabIndex = 156
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(11, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(197, 17)
        Me.Label9.TabIndex = 157
        Me.Label9.Text = "Descrizione ..................................."
        '
        'TextBoxCliFor
        '
        Me.TextBoxCliFor.Location = New System.Drawing.Point(84, 19)
        Me.TextBoxCliFor.Name = "TextBoxCliFor"
        Me.TextBoxCliFor.Size = New System.Drawing.Size(114, 20)
        Me.TextBoxCliFor.TabIndex = 154
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(11, 22)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(197, 17)
        Me.Label19.TabIndex = 155
        Me.Label19.Text = "Cli/For ..................................."
        '
        'TextBoxPdCNew
        '
        Me.TextBoxPdCNew.Location = New System.Drawing.Point(1363, 34)
        Me.TextBoxPdCNew.Name = "TextBoxPdCNew"
        Me.TextBoxPdCNew.Size = New System.Drawing.Size(211, 20)
        Me.TextBoxPdCNew.TabIndex = 178
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(1290, 37)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(197, 17)
        Me.Label20.TabIndex = 179
        Me.Label20.Text = "PdC new ..................................."
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button14)
        Me.GroupBox2.Controls.Add(Me.Button13)
        Me.GroupBox2.Controls.Add(Me.Button11)
        Me.GroupBox2.Controls.Add(Me.ComboBoxModificaAC)
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Controls.Add(Me.ComboBoxModificaAF)
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.ComboBoxModificaMF)
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me.Button9)
        Me.GroupBox2.Controls.Add(Me.TextBoxImportoTempi)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Location = New System.Drawing.Point(568, 642)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(248, 178)
        Me.GroupBox2.TabIndex = 183
        Me.GroupBox2.TabStop = False
        '
        'Button14
        '
        Me.Button14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button14.Image = CType(resources.GetObject("Button14.Image"), System.Drawing.Image)
        Me.Button14.Location = New System.Drawing.Point(162, 107)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(30, 24)
        Me.Button14.TabIndex = 181
        Me.Button14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button13
        '
        Me.Button13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button13.Image = CType(resources.GetObject("Button13.Image"), System.Drawing.Image)
        Me.Button13.Location = New System.Drawing.Point(162, 77)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(30, 24)
        Me.Button13.TabIndex = 180
        Me.Button13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button11
        '
        Me.Button11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
        Me.Button11.Location = New System.Drawing.Point(162, 47)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(30, 24)
        Me.Button11.TabIndex = 179
        Me.Button11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComboBoxModificaAC
        '
        Me.ComboBoxModificaAC.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBoxModificaAC.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxModificaAC.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBoxModificaAC.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxModificaAC.FormattingEnabled = True
        Me.ComboBoxModificaAC.Location = New System.Drawing.Point(88, 107)
        Me.ComboBoxModificaAC.Name = "ComboBoxModificaAC"
        Me.ComboBoxModificaAC.Size = New System.Drawing.Size(67, 22)
        Me.ComboBoxModificaAC.TabIndex = 177
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(13, 111)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(91, 13)
        Me.Label26.TabIndex = 178
        Me.Label26.Text = "Modifica AC ........"
        '
        'ComboBoxModificaAF
        '
        Me.ComboBoxModificaAF.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBoxModificaAF.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxModificaAF.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBoxModificaAF.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxModificaAF.FormattingEnabled = True
        Me.ComboBoxModificaAF.Location = New System.Drawing.Point(88, 77)
        Me.ComboBoxModificaAF.Name = "ComboBoxModificaAF"
        Me.ComboBoxModificaAF.Size = New System.Drawing.Size(67, 22)
        Me.ComboBoxModificaAF.TabIndex = 175
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(13, 81)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(90, 13)
        Me.Label25.TabIndex = 176
        Me.Label25.Text = "Modifica AF ........"
        '
        'ComboBoxModificaMF
        '
        Me.ComboBoxModificaMF.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBoxModificaMF.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxModificaMF.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBoxModificaMF.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxModificaMF.FormattingEnabled = True
        Me.ComboBoxModificaMF.Location = New System.Drawing.Point(88, 47)
        Me.ComboBoxModificaMF.Name = "ComboBoxModificaMF"
        Me.ComboBoxModificaMF.Size = New System.Drawing.Size(50, 22)
        Me.ComboBoxModificaMF.TabIndex = 173
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(13, 51)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(92, 13)
        Me.Label24.TabIndex = 174
        Me.Label24.Text = "Modifica MF ........"
        '
        'Button9
        '
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.Location = New System.Drawing.Point(208, 18)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(30, 24)
        Me.Button9.TabIndex = 170
        Me.Button9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxImportoTempi
        '
        Me.TextBoxImportoTempi.Location = New System.Drawing.Point(88, 21)
        Me.TextBoxImportoTempi.Name = "TextBoxImportoTempi"
        Me.TextBoxImportoTempi.Size = New System.Drawing.Size(114, 20)
        Me.TextBoxImportoTempi.TabIndex = 168
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(15, 24)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(197, 17)
        Me.Label23.TabIndex = 169
        Me.Label23.Text = "Importo ............................."
        '
        'Button10
        '
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.ForeColor = System.Drawing.Color.Red
        Me.Button10.Location = New System.Drawing.Point(9, 71)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(99, 27)
        Me.Button10.TabIndex = 172
        Me.Button10.Text = "Allinea costi"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'ComboBoxConsuntiva
        '
        Me.ComboBoxConsuntiva.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBoxConsuntiva.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxConsuntiva.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBoxConsuntiva.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxConsuntiva.FormattingEnabled = True
        Me.ComboBoxConsuntiva.Location = New System.Drawing.Point(46, 34)
        Me.ComboBoxConsuntiva.Name = "ComboBoxConsuntiva"
        Me.ComboBoxConsuntiva.Size = New System.Drawing.Size(62, 22)
        Me.ComboBoxConsuntiva.TabIndex = 166
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(6, 16)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(102, 13)
        Me.Label22.TabIndex = 167
        Me.Label22.Text = "Consuntiva al mese:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.ComboBoxConsuntiva)
        Me.GroupBox3.Controls.Add(Me.Button10)
        Me.GroupBox3.Location = New System.Drawing.Point(827, 652)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(116, 137)
        Me.GroupBox3.TabIndex = 184
        Me.GroupBox3.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.AllowMerge = False
        Me.MenuStrip1.BackColor = System.Drawing.Color.YellowGreen
        Me.MenuStrip1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.MenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1663, 24)
        Me.MenuStrip1.TabIndex = 190
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'CmdManFin
        '
        Me.CmdManFin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdManFin.Image = CType(resources.GetObject("CmdManFin.Image"), System.Drawing.Image)
        Me.CmdManFin.Location = New System.Drawing.Point(213, 636)
        Me.CmdManFin.Name = "CmdManFin"
        Me.CmdManFin.Size = New System.Drawing.Size(30, 24)
        Me.CmdManFin.TabIndex = 187
        Me.CmdManFin.Tag = "Ricalcola manifestazioni finanziarie"
        Me.CmdManFin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button15
        '
        Me.Button15.Enabled = False
        Me.Button15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button15.Image = CType(resources.GetObject("Button15.Image"), System.Drawing.Image)
        Me.Button15.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button15.Location = New System.Drawing.Point(1435, 756)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(126, 40)
        Me.Button15.TabIndex = 185
        Me.Button15.Text = "Aggiorna lo storico"
        Me.Button15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CmdPdCCancella
        '
        Me.CmdPdCCancella.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdPdCCancella.Image = CType(resources.GetObject("CmdPdCCancella.Image"), System.Drawing.Image)
        Me.CmdPdCCancella.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdPdCCancella.Location = New System.Drawing.Point(1616, 31)
        Me.CmdPdCCancella.Name = "CmdPdCCancella"
        Me.CmdPdCCancella.Size = New System.Drawing.Size(30, 24)
        Me.CmdPdCCancella.TabIndex = 181
        Me.CmdPdCCancella.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CmdPdcNew
        '
        Me.CmdPdcNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdPdcNew.Image = CType(resources.GetObject("CmdPdcNew.Image"), System.Drawing.Image)
        Me.CmdPdcNew.Location = New System.Drawing.Point(1580, 31)
        Me.CmdPdcNew.Name = "CmdPdcNew"
        Me.CmdPdcNew.Size = New System.Drawing.Size(30, 24)
        Me.CmdPdcNew.TabIndex = 180
        Me.CmdPdcNew.TabStop = False
        Me.CmdPdcNew.Text = "61"
        '
        'CmdRinuncia
        '
        Me.CmdRinuncia.Enabled = False
        Me.CmdRinuncia.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdRinuncia.Image = CType(resources.GetObject("CmdRinuncia.Image"), System.Drawing.Image)
        Me.CmdRinuncia.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdRinuncia.Location = New System.Drawing.Point(105, 636)
        Me.CmdRinuncia.Name = "CmdRinuncia"
        Me.CmdRinuncia.Size = New System.Drawing.Size(30, 24)
        Me.CmdRinuncia.TabIndex = 173
        Me.CmdRinuncia.Tag = "Annulla"
        Me.CmdRinuncia.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CmdSalva
        '
        Me.CmdSalva.Enabled = False
        Me.CmdSalva.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdSalva.Image = CType(resources.GetObject("CmdSalva.Image"), System.Drawing.Image)
        Me.CmdSalva.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdSalva.Location = New System.Drawing.Point(71, 636)
        Me.CmdSalva.Name = "CmdSalva"
        Me.CmdSalva.Size = New System.Drawing.Size(30, 24)
        Me.CmdSalva.TabIndex = 172
        Me.CmdSalva.Tag = "Registra"
        Me.CmdSalva.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CmdDuplica
        '
        Me.CmdDuplica.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdDuplica.Image = CType(resources.GetObject("CmdDuplica.Image"), System.Drawing.Image)
        Me.CmdDuplica.Location = New System.Drawing.Point(177, 636)
        Me.CmdDuplica.Name = "CmdDuplica"
        Me.CmdDuplica.Size = New System.Drawing.Size(30, 24)
        Me.CmdDuplica.TabIndex = 86
        Me.CmdDuplica.Tag = "Duplica"
        Me.CmdDuplica.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CmdModifica
        '
        Me.CmdModifica.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdModifica.Image = CType(resources.GetObject("CmdModifica.Image"), System.Drawing.Image)
        Me.CmdModifica.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdModifica.Location = New System.Drawing.Point(37, 636)
        Me.CmdModifica.Name = "CmdModifica"
        Me.CmdModifica.Size = New System.Drawing.Size(30, 24)
        Me.CmdModifica.TabIndex = 85
        Me.CmdModifica.Tag = "Modifica"
        Me.CmdModifica.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CmdCancella
        '
        Me.CmdCancella.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdCancella.Image = CType(resources.GetObject("CmdCancella.Image"), System.Drawing.Image)
        Me.CmdCancella.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdCancella.Location = New System.Drawing.Point(141, 636)
        Me.CmdCancella.Name = "CmdCancella"
        Me.CmdCancella.Size = New System.Drawing.Size(30, 24)
        Me.CmdCancella.TabIndex = 82
        Me.CmdCancella.Tag = "Cancella"
        Me.CmdCancella.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CmdNuovo
        '
        Me.CmdNuovo.AccessibleName = "Nuovo"
        Me.CmdNuovo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdNuovo.Image = CType(resources.GetObject("CmdNuovo.Image"), System.Drawing.Image)
        Me.CmdNuovo.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdNuovo.Location = New System.Drawing.Point(1, 636)
        Me.CmdNuovo.Name = "CmdNuovo"
        Me.CmdNuovo.Size = New System.Drawing.Size(30, 24)
        Me.CmdNuovo.TabIndex = 81
        Me.CmdNuovo.Tag = "Nuovo"
        Me.CmdNuovo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CmdFine
        '
        Me.CmdFine.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdFine.Image = CType(resources.GetObject("CmdFine.Image"), System.Drawing.Image)
        Me.CmdFine.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdFine.Location = New System.Drawing.Point(1577, 755)
        Me.CmdFine.Name = "CmdFine"
        Me.CmdFine.Size = New System.Drawing.Size(78, 39)
        Me.CmdFine.TabIndex = 73
        Me.CmdFine.Text = "Fine" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.CmdFine.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button3
        '
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(589, 50)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(30, 24)
        Me.Button3.TabIndex = 3
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(899, 139)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(114, 64)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 191
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Visible = False
        '
        'Button19
        '
        Me.Button19.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button19.Image = CType(resources.GetObject("Button19.Image"), System.Drawing.Image)
        Me.Button19.Location = New System.Drawing.Point(927, 56)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(30, 28)
        Me.Button19.TabIndex = 192
        Me.Button19.TabStop = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox1.Location = New System.Drawing.Point(848, 36)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(109, 17)
        Me.CheckBox1.TabIndex = 193
        Me.CheckBox1.Text = "Mostra tutti i conti"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(1399, 64)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(218, 20)
        Me.TextBox1.TabIndex = 194
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(964, 38)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(197, 17)
        Me.Label18.TabIndex = 195
        Me.Label18.Text = "Filtra NoteSTD ..................................."
        '
        'Button18
        '
        Me.Button18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button18.Image = CType(resources.GetObject("Button18.Image"), System.Drawing.Image)
        Me.Button18.Location = New System.Drawing.Point(1623, 61)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(30, 24)
        Me.Button18.TabIndex = 196
        Me.Button18.TabStop = False
        Me.Button18.Text = "61"
        '
        'Button20
        '
        Me.Button20.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button20.Image = CType(resources.GetObject("Button20.Image"), System.Drawing.Image)
        Me.Button20.Location = New System.Drawing.Point(888, 58)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(30, 24)
        Me.Button20.TabIndex = 199
        Me.Button20.TabStop = False
        Me.Button20.Text = "61"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(714, 64)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(165, 20)
        Me.TextBox2.TabIndex = 197
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(655, 67)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(197, 17)
        Me.Label21.TabIndex = 198
        Me.Label21.Text = "Filtra ..................................."
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(1245, 65)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(101, 17)
        Me.RadioButton1.TabIndex = 202
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Filtra: Note STD"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RadioButton2.Location = New System.Drawing.Point(1352, 65)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(41, 17)
        Me.RadioButton2.TabIndex = 203
        Me.RadioButton2.Text = "Rif."
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'ComboBox5
        '
        Me.ComboBox5.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBox5.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox5.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox5.FormattingEnabled = True
        Me.ComboBox5.Location = New System.Drawing.Point(104, 31)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(135, 21)
        Me.ComboBox5.TabIndex = 204
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(7, 31)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(115, 13)
        Me.Label27.TabIndex = 205
        Me.Label27.Text = "Archiviazione .............."
        '
        'Frm_BCoStorico
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1663, 825)
        Me.Controls.Add(Me.ComboBox5)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.Button20)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.CmdManFin)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.CmdPdCCancella)
        Me.Controls.Add(Me.CmdPdcNew)
        Me.Controls.Add(Me.TextBoxPdCNew)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.CmdRinuncia)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CmdSalva)
        Me.Controls.Add(Me.CmdDuplica)
        Me.Controls.Add(Me.CmdModifica)
        Me.Controls.Add(Me.CmdCancella)
        Me.Controls.Add(Me.CmdNuovo)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ListView5)
        Me.Controls.Add(Me.CmdFine)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.ListView4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.ListView3)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.ComboBox3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "Frm_BCoStorico"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BCo storico"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
