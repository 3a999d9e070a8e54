Partial Class Frm_ReportsBCo
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ReportsBCo))
        Me.ComboAnnoBudget = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.ComboDataTrim = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxMeseFine = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ComboBoxMeseInizio = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Button29 = New System.Windows.Forms.Button()
        Me.Button28 = New System.Windows.Forms.Button()
        Me.Button26 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.CmdStampa = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ComboDataBudget = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.Button37 = New System.Windows.Forms.Button()
        Me.Button34 = New System.Windows.Forms.Button()
        Me.Button33 = New System.Windows.Forms.Button()
        Me.Button25 = New System.Windows.Forms.Button()
        Me.CmdStampaConfronto = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.CmdConfrontoDirezionale = New System.Windows.Forms.Button()
        Me.ComboData2 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboData1 = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.ComboDataConfr2 = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ComboDataConfr1 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.ComboData3 = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Button32 = New System.Windows.Forms.Button()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Button30 = New System.Windows.Forms.Button()
        Me.Button31 = New System.Windows.Forms.Button()
        Me.Button35 = New System.Windows.Forms.Button()
        Me.Button36 = New System.Windows.Forms.Button()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ComboBox6 = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Button38 = New System.Windows.Forms.Button()
        Me.Button45 = New System.Windows.Forms.Button()
        Me.Button27 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CmdFine = New System.Windows.Forms.Button()
        Me.Button39 = New System.Windows.Forms.Button()
        Me.Button40 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.SuspendLayout()
        'ComboAnnoBudget
        Me.ComboAnnoBudget.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboAnnoBudget.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboAnnoBudget.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboAnnoBudget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboAnnoBudget.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboAnnoBudget.FormattingEnabled = True
        Me.ComboAnnoBudget.Location = New System.Drawing.Point(110, 19)
        Me.ComboAnnoBudget.Name = "ComboAnnoBudget"
        Me.ComboAnnoBudget.Size = New System.Drawing.Size(78, 22)
        Me.ComboAnnoBudget.Sorted = True
        Me.ComboAnnoBudget.TabIndex = 67
        Me.ComboAnnoBudget.Visible = False
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 70
        Me.Label3.Text = "Anno budget ......."
        Me.Label3.Visible = False
        'ComboBox2
        Me.ComboBox2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBox2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox2.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(95, 15)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(170, 22)
        Me.ComboBox2.Sorted = True
        Me.ComboBox2.TabIndex = 66
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 13)
        Me.Label2.TabIndex = 69
        Me.Label2.Text = "Commessa ......."
        'ComboBox1
        Me.ComboBox1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox1.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Font = New System.Drawing.Font("Recursive Mono Linear", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(84, 31)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(170, 24)
        Me.ComboBox1.Sorted = True
        Me.ComboBox1.TabIndex = 65
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 68
        Me.Label1.Text = "Azienda ............."
        'GroupBox1
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(278, 67)
        Me.GroupBox1.TabIndex = 71
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Società / Area "
        'GroupBox2
        Me.GroupBox2.Controls.Add(Me.Button11)
        Me.GroupBox2.Controls.Add(Me.Button10)
        Me.GroupBox2.Controls.Add(Me.ComboAnnoBudget)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(607, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(227, 121)
        Me.GroupBox2.TabIndex = 72
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Stampa budget "
        'Button11
        Me.Button11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button11.ForeColor = System.Drawing.Color.DarkGoldenrod
        Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
        Me.Button11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button11.Location = New System.Drawing.Point(15, 104)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(199, 39)
        Me.Button11.TabIndex = 86
        Me.Button11.Text = "Stampa confronto budget"
        Me.Button11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button11.Visible = False
        'Button10
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.ForeColor = System.Drawing.Color.DarkGoldenrod
        Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
        Me.Button10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button10.Location = New System.Drawing.Point(12, 47)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(199, 39)
        Me.Button10.TabIndex = 85
        Me.Button10.Text = "Stampa budget"
        Me.Button10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'ComboDataTrim
        Me.ComboDataTrim.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboDataTrim.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboDataTrim.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboDataTrim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDataTrim.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboDataTrim.FormattingEnabled = True
        Me.ComboDataTrim.Location = New System.Drawing.Point(159, 99)
        Me.ComboDataTrim.Name = "ComboDataTrim"
        Me.ComboDataTrim.Size = New System.Drawing.Size(104, 22)
        Me.ComboDataTrim.TabIndex = 71
        'Label5
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(14, 102)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(183, 13)
        Me.Label5.TabIndex = 72
        Me.Label5.Text = "Data riferimento ................................."
        'ComboBoxMeseFine
        Me.ComboBoxMeseFine.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBoxMeseFine.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxMeseFine.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBoxMeseFine.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxMeseFine.FormattingEnabled = True
        Me.ComboBoxMeseFine.Location = New System.Drawing.Point(75, 65)
        Me.ComboBoxMeseFine.Name = "ComboBoxMeseFine"
        Me.ComboBoxMeseFine.Size = New System.Drawing.Size(50, 22)
        Me.ComboBoxMeseFine.TabIndex = 179
        'Label17
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(14, 70)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(53, 13)
        Me.Label17.TabIndex = 180
        Me.Label17.Text = "Mese fine"
        'ComboBoxMeseInizio
        Me.ComboBoxMeseInizio.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBoxMeseInizio.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBoxMeseInizio.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBoxMeseInizio.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBoxMeseInizio.FormattingEnabled = True
        Me.ComboBoxMeseInizio.Location = New System.Drawing.Point(75, 41)
        Me.ComboBoxMeseInizio.Name = "ComboBoxMeseInizio"
        Me.ComboBoxMeseInizio.Size = New System.Drawing.Size(50, 22)
        Me.ComboBoxMeseInizio.TabIndex = 177
        'Label16
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(14, 46)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(59, 13)
        Me.Label16.TabIndex = 178
        Me.Label16.Text = "Mese inizio"
        'GroupBox3
        Me.GroupBox3.Controls.Add(Me.CheckBox2)
        Me.GroupBox3.Controls.Add(Me.Button29)
        Me.GroupBox3.Controls.Add(Me.Button28)
        Me.GroupBox3.Controls.Add(Me.Button26)
        Me.GroupBox3.Controls.Add(Me.Button16)
        Me.GroupBox3.Controls.Add(Me.RadioButton2)
        Me.GroupBox3.Controls.Add(Me.ComboBoxMeseFine)
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Controls.Add(Me.ComboDataTrim)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.CmdStampa)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.ComboBoxMeseInizio)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 85)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(278, 305)
        Me.GroupBox3.TabIndex = 73
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Infragruppo"
        'CheckBox2
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(102, 19)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(158, 17)
        Me.CheckBox2.TabIndex = 184
        Me.CheckBox2.Text = "Distingue Gest. straordinaria"
        Me.CheckBox2.UseVisualStyleBackColor = True
        'Button29
        Me.Button29.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button29.ForeColor = System.Drawing.Color.DarkGreen
        Me.Button29.Image = CType(resources.GetObject("Button29.Image"), System.Drawing.Image)
        Me.Button29.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button29.Location = New System.Drawing.Point(12, 254)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(251, 33)
        Me.Button29.TabIndex = 183
        Me.Button29.Text = "Dettaglio consolidato riclassificato"
        Me.Button29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button28
        Me.Button28.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button28.ForeColor = System.Drawing.Color.DarkGreen
        Me.Button28.Image = CType(resources.GetObject("Button28.Image"), System.Drawing.Image)
        Me.Button28.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button28.Location = New System.Drawing.Point(12, 212)
        Me.Button28.Name = "Button28"
        Me.Button28.Size = New System.Drawing.Size(251, 33)
        Me.Button28.TabIndex = 182
        Me.Button28.Text = "Saldi conti contabili"
        Me.Button28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button26
        Me.Button26.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button26.ForeColor = System.Drawing.Color.DarkGreen
        Me.Button26.Image = CType(resources.GetObject("Button26.Image"), System.Drawing.Image)
        Me.Button26.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button26.Location = New System.Drawing.Point(12, 172)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(251, 33)
        Me.Button26.TabIndex = 91
        Me.Button26.Text = "Analisi dati per commessa"
        Me.Button26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button16
        Me.Button16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button16.ForeColor = System.Drawing.Color.DarkGreen
        Me.Button16.Image = CType(resources.GetObject("Button16.Image"), System.Drawing.Image)
        Me.Button16.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button16.Location = New System.Drawing.Point(111, 127)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(152, 39)
        Me.Button16.TabIndex = 181
        Me.Button16.Text = "Analisi dati (Direzionale)"
        Me.Button16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'RadioButton2
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(48, 18)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(39, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "No"
        Me.RadioButton2.UseVisualStyleBackColor = True
        'RadioButton1
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(6, 18)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(34, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Sì"
        Me.RadioButton1.UseVisualStyleBackColor = True
        'CmdStampa
        Me.CmdStampa.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdStampa.ForeColor = System.Drawing.Color.Red
        Me.CmdStampa.Image = CType(resources.GetObject("CmdStampa.Image"), System.Drawing.Image)
        Me.CmdStampa.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdStampa.Location = New System.Drawing.Point(131, 48)
        Me.CmdStampa.Name = "CmdStampa"
        Me.CmdStampa.Size = New System.Drawing.Size(129, 39)
        Me.CmdStampa.TabIndex = 75
        Me.CmdStampa.Text = "Direzionale"
        Me.CmdStampa.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'GroupBox4
        Me.GroupBox4.Controls.Add(Me.ComboDataBudget)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Location = New System.Drawing.Point(608, 359)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(227, 81)
        Me.GroupBox4.TabIndex = 74
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = " Date riferimento "
        Me.GroupBox4.Visible = False
        'ComboDataBudget
        Me.ComboDataBudget.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboDataBudget.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboDataBudget.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboDataBudget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDataBudget.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboDataBudget.FormattingEnabled = True
        Me.ComboDataBudget.Location = New System.Drawing.Point(90, 19)
        Me.ComboDataBudget.Name = "ComboDataBudget"
        Me.ComboDataBudget.Size = New System.Drawing.Size(104, 22)
        Me.ComboDataBudget.Sorted = True
        Me.ComboDataBudget.TabIndex = 69
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(92, 13)
        Me.Label4.TabIndex = 71
        Me.Label4.Text = "Anno budget ......."
        'GroupBox5
        Me.GroupBox5.Controls.Add(Me.Button22)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.Button20)
        Me.GroupBox5.Controls.Add(Me.Button13)
        Me.GroupBox5.Controls.Add(Me.Button8)
        Me.GroupBox5.Controls.Add(Me.Button9)
        Me.GroupBox5.Controls.Add(Me.Button7)
        Me.GroupBox5.Controls.Add(Me.ComboBox2)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.Button2)
        Me.GroupBox5.Controls.Add(Me.Button4)
        Me.GroupBox5.Controls.Add(Me.Button3)
        Me.GroupBox5.Location = New System.Drawing.Point(841, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(288, 485)
        Me.GroupBox5.TabIndex = 83
        Me.GroupBox5.TabStop = False
        'Button22
        Me.Button22.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button22.Image = CType(resources.GetObject("Button22.Image"), System.Drawing.Image)
        Me.Button22.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button22.Location = New System.Drawing.Point(17, 440)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(248, 39)
        Me.Button22.TabIndex = 88
        Me.Button22.Text = "Actual mensilizzato su IV direttiva CEE"
        Me.Button22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label13
        Me.Label13.Location = New System.Drawing.Point(20, 412)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(240, 36)
        Me.Label13.TabIndex = 89
        Me.Label13.Text = "(la data di riferimento è la prima data del ""confronto situazioni"")"
        'Button20
        Me.Button20.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button20.ForeColor = System.Drawing.Color.Blue
        Me.Button20.Image = CType(resources.GetObject("Button20.Image"), System.Drawing.Image)
        Me.Button20.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button20.Location = New System.Drawing.Point(17, 340)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(248, 39)
        Me.Button20.TabIndex = 87
        Me.Button20.Text = "Actual mensilizz. per commessa direzionale"
        Me.Button20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button13
        Me.Button13.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button13.Image = CType(resources.GetObject("Button13.Image"), System.Drawing.Image)
        Me.Button13.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button13.Location = New System.Drawing.Point(17, 296)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(248, 39)
        Me.Button13.TabIndex = 86
        Me.Button13.Text = "Budget mensilizz. per commessa direzionale"
        Me.Button13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button8
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button8.Location = New System.Drawing.Point(17, 123)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(248, 39)
        Me.Button8.TabIndex = 85
        Me.Button8.Text = "Budget o actual mensilizzato aggregato"
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button9
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button9.Location = New System.Drawing.Point(17, 80)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(248, 39)
        Me.Button9.TabIndex = 84
        Me.Button9.Text = "Budget o actual mensilizzato per commessa"
        Me.Button9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button7
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button7.Location = New System.Drawing.Point(-231, 215)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(248, 39)
        Me.Button7.TabIndex = 83
        Me.Button7.Text = "Actual+Forecast mensilizzato aggregato"
        Me.Button7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button7.Visible = False
        'Button2
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(-231, 172)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(248, 39)
        Me.Button2.TabIndex = 78
        Me.Button2.Text = "Actual+Forecast mensilizzato per commessa"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button2.Visible = False
        'Button4
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.ForeColor = System.Drawing.Color.Green
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button4.Location = New System.Drawing.Point(17, 190)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(248, 39)
        Me.Button4.TabIndex = 80
        Me.Button4.Text = "Forecast YTD trim.dettagliato"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button3
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.ForeColor = System.Drawing.Color.Green
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.Location = New System.Drawing.Point(17, 235)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(248, 39)
        Me.Button3.TabIndex = 79
        Me.Button3.Text = "Forecast YTD trim.aggregato"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'GroupBox6
        Me.GroupBox6.Controls.Add(Me.CheckBox3)
        Me.GroupBox6.Controls.Add(Me.Button37)
        Me.GroupBox6.Controls.Add(Me.Button34)
        Me.GroupBox6.Controls.Add(Me.Button33)
        Me.GroupBox6.Controls.Add(Me.Button25)
        Me.GroupBox6.Controls.Add(Me.CmdStampaConfronto)
        Me.GroupBox6.Controls.Add(Me.Button12)
        Me.GroupBox6.Controls.Add(Me.CmdConfrontoDirezionale)
        Me.GroupBox6.Controls.Add(Me.ComboData2)
        Me.GroupBox6.Controls.Add(Me.Label7)
        Me.GroupBox6.Controls.Add(Me.ComboData1)
        Me.GroupBox6.Controls.Add(Me.Label6)
        Me.GroupBox6.Location = New System.Drawing.Point(308, 12)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(266, 448)
        Me.GroupBox6.TabIndex = 84
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Confronto situazioni"
        'CheckBox3
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(99, 96)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(158, 17)
        Me.CheckBox3.TabIndex = 185
        Me.CheckBox3.Text = "Distingue Gest. straordinaria"
        Me.CheckBox3.UseVisualStyleBackColor = True
        'Button37
        Me.Button37.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button37.ForeColor = System.Drawing.Color.Blue
        Me.Button37.Image = CType(resources.GetObject("Button37.Image"), System.Drawing.Image)
        Me.Button37.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button37.Location = New System.Drawing.Point(20, 348)
        Me.Button37.Name = "Button37"
        Me.Button37.Size = New System.Drawing.Size(237, 39)
        Me.Button37.TabIndex = 90
        Me.Button37.Text = "Confronto situaz. per commessa dettaglio"
        Me.Button37.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button34
        Me.Button34.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button34.Image = CType(resources.GetObject("Button34.Image"), System.Drawing.Image)
        Me.Button34.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button34.Location = New System.Drawing.Point(20, 389)
        Me.Button34.Name = "Button34"
        Me.Button34.Size = New System.Drawing.Size(237, 39)
        Me.Button34.TabIndex = 89
        Me.Button34.Text = "Direzionale situazioni per commessa"
        Me.Button34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button33
        Me.Button33.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button33.ForeColor = System.Drawing.Color.Blue
        Me.Button33.Image = CType(resources.GetObject("Button33.Image"), System.Drawing.Image)
        Me.Button33.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button33.Location = New System.Drawing.Point(20, 308)
        Me.Button33.Name = "Button33"
        Me.Button33.Size = New System.Drawing.Size(237, 39)
        Me.Button33.TabIndex = 88
        Me.Button33.Text = "Confronto situazioni per commessa"
        Me.Button33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button25
        Me.Button25.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button25.ForeColor = System.Drawing.Color.Blue
        Me.Button25.Image = CType(resources.GetObject("Button25.Image"), System.Drawing.Image)
        Me.Button25.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button25.Location = New System.Drawing.Point(99, 265)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(158, 39)
        Me.Button25.TabIndex = 87
        Me.Button25.Text = "Confronto situazioni  (dettaglio)*"
        Me.Button25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'CmdStampaConfronto
        Me.CmdStampaConfronto.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdStampaConfronto.ForeColor = System.Drawing.Color.Blue
        Me.CmdStampaConfronto.Image = CType(resources.GetObject("CmdStampaConfronto.Image"), System.Drawing.Image)
        Me.CmdStampaConfronto.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdStampaConfronto.Location = New System.Drawing.Point(99, 220)
        Me.CmdStampaConfronto.Name = "CmdStampaConfronto"
        Me.CmdStampaConfronto.Size = New System.Drawing.Size(158, 39)
        Me.CmdStampaConfronto.TabIndex = 86
        Me.CmdStampaConfronto.Text = "Confronto situazioni *"
        Me.CmdStampaConfronto.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button12
        Me.Button12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button12.Image = CType(resources.GetObject("Button12.Image"), System.Drawing.Image)
        Me.Button12.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button12.Location = New System.Drawing.Point(99, 175)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(158, 39)
        Me.Button12.TabIndex = 78
        Me.Button12.Text = "IV direttiva CEE *"
        Me.Button12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'CmdConfrontoDirezionale
        Me.CmdConfrontoDirezionale.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdConfrontoDirezionale.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.CmdConfrontoDirezionale.Image = CType(resources.GetObject("CmdConfrontoDirezionale.Image"), System.Drawing.Image)
        Me.CmdConfrontoDirezionale.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdConfrontoDirezionale.Location = New System.Drawing.Point(99, 119)
        Me.CmdConfrontoDirezionale.Name = "CmdConfrontoDirezionale"
        Me.CmdConfrontoDirezionale.Size = New System.Drawing.Size(158, 39)
        Me.CmdConfrontoDirezionale.TabIndex = 77
        Me.CmdConfrontoDirezionale.Text = "Direzionale"
        Me.CmdConfrontoDirezionale.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'ComboData2
        Me.ComboData2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboData2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboData2.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboData2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboData2.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboData2.FormattingEnabled = True
        Me.ComboData2.Location = New System.Drawing.Point(111, 56)
        Me.ComboData2.Name = "ComboData2"
        Me.ComboData2.Size = New System.Drawing.Size(146, 22)
        Me.ComboData2.TabIndex = 75
        'Label7
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 56)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(160, 13)
        Me.Label7.TabIndex = 76
        Me.Label7.Text = "2^ data ......................................"
        'ComboData1
        Me.ComboData1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboData1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboData1.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboData1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboData1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboData1.FormattingEnabled = True
        Me.ComboData1.Location = New System.Drawing.Point(111, 26)
        Me.ComboData1.Name = "ComboData1"
        Me.ComboData1.Size = New System.Drawing.Size(146, 22)
        Me.ComboData1.TabIndex = 73
        'Label6
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 26)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(127, 13)
        Me.Label6.TabIndex = 74
        Me.Label6.Text = "1^ data ..........................."
        'GroupBox7
        Me.GroupBox7.Controls.Add(Me.ComboDataConfr2)
        Me.GroupBox7.Controls.Add(Me.Label9)
        Me.GroupBox7.Controls.Add(Me.ComboDataConfr1)
        Me.GroupBox7.Controls.Add(Me.Label8)
        Me.GroupBox7.Location = New System.Drawing.Point(1146, 310)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(294, 164)
        Me.GroupBox7.TabIndex = 85
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Confronto situazioni"
        Me.GroupBox7.Visible = False
        'ComboDataConfr2
        Me.ComboDataConfr2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboDataConfr2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboDataConfr2.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboDataConfr2.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboDataConfr2.FormattingEnabled = True
        Me.ComboDataConfr2.Location = New System.Drawing.Point(169, 58)
        Me.ComboDataConfr2.Name = "ComboDataConfr2"
        Me.ComboDataConfr2.Size = New System.Drawing.Size(104, 22)
        Me.ComboDataConfr2.TabIndex = 75
        'Label9
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 61)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(234, 13)
        Me.Label9.TabIndex = 76
        Me.Label9.Text = "Data a confronto ................................................"
        'ComboDataConfr1
        Me.ComboDataConfr1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboDataConfr1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboDataConfr1.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboDataConfr1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboDataConfr1.FormattingEnabled = True
        Me.ComboDataConfr1.Location = New System.Drawing.Point(169, 26)
        Me.ComboDataConfr1.Name = "ComboDataConfr1"
        Me.ComboDataConfr1.Size = New System.Drawing.Size(104, 22)
        Me.ComboDataConfr1.TabIndex = 73
        'Label8
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 29)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(239, 13)
        Me.Label8.TabIndex = 74
        Me.Label8.Text = "Data di riferimento ................................................"
        'GroupBox8
        Me.GroupBox8.Controls.Add(Me.ComboData3)
        Me.GroupBox8.Controls.Add(Me.Label11)
        Me.GroupBox8.Controls.Add(Me.Label10)
        Me.GroupBox8.Controls.Add(Me.Button15)
        Me.GroupBox8.Location = New System.Drawing.Point(611, 161)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(222, 192)
        Me.GroupBox8.TabIndex = 88
        Me.GroupBox8.TabStop = False
        'ComboData3
        Me.ComboData3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboData3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboData3.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboData3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboData3.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboData3.FormattingEnabled = True
        Me.ComboData3.Location = New System.Drawing.Point(75, 20)
        Me.ComboData3.Name = "ComboData3"
        Me.ComboData3.Size = New System.Drawing.Size(132, 22)
        Me.ComboData3.TabIndex = 89
        'Label11
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 23)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(160, 13)
        Me.Label11.TabIndex = 90
        Me.Label11.Text = "3^ data ......................................"
        'Label10
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Location = New System.Drawing.Point(11, 53)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(196, 74)
        Me.Label10.TabIndex = 88
        Me.Label10.Text = "La data della situazione actual è la 1^ data, la data del primo confronto è la 2^" &
    " data. Inserire qui sopra la 3^ data. Il Budget e l'anno precedente vengono sele" &
    "zionati automaticamente."
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        'Button15
        Me.Button15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button15.ForeColor = System.Drawing.Color.Blue
        Me.Button15.Image = CType(resources.GetObject("Button15.Image"), System.Drawing.Image)
        Me.Button15.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button15.Location = New System.Drawing.Point(11, 136)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(196, 39)
        Me.Button15.TabIndex = 87
        Me.Button15.Text = "Confronto5 situazioni"
        Me.Button15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'GroupBox9
        Me.GroupBox9.Controls.Add(Me.Button21)
        Me.GroupBox9.Controls.Add(Me.Button19)
        Me.GroupBox9.Controls.Add(Me.Button18)
        Me.GroupBox9.Controls.Add(Me.TextBox1)
        Me.GroupBox9.Controls.Add(Me.Label12)
        Me.GroupBox9.Controls.Add(Me.Button17)
        Me.GroupBox9.Location = New System.Drawing.Point(1144, 27)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(198, 251)
        Me.GroupBox9.TabIndex = 89
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Stato patrimoniale"
        'Button21
        Me.Button21.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button21.ForeColor = System.Drawing.Color.DarkGreen
        Me.Button21.Image = CType(resources.GetObject("Button21.Image"), System.Drawing.Image)
        Me.Button21.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button21.Location = New System.Drawing.Point(52, 188)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(139, 39)
        Me.Button21.TabIndex = 182
        Me.Button21.Text = "Dettaglio crediti   finanziari PFN"
        Me.Button21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button19
        Me.Button19.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button19.ForeColor = System.Drawing.Color.MediumSlateBlue
        Me.Button19.Image = CType(resources.GetObject("Button19.Image"), System.Drawing.Image)
        Me.Button19.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button19.Location = New System.Drawing.Point(53, 143)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(138, 39)
        Me.Button19.TabIndex = 89
        Me.Button19.Text = "Dettaglio primanota"
        Me.Button19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button18
        Me.Button18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button18.ForeColor = System.Drawing.Color.Purple
        Me.Button18.Image = CType(resources.GetObject("Button18.Image"), System.Drawing.Image)
        Me.Button18.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button18.Location = New System.Drawing.Point(5, 97)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(186, 39)
        Me.Button18.TabIndex = 88
        Me.Button18.Text = "             Posizione finanziaria netta          (con dettaglio)"
        Me.Button18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox1
        Me.TextBox1.Location = New System.Drawing.Point(108, 25)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(83, 20)
        Me.TextBox1.TabIndex = 87
        Me.TextBox1.Text = "31/12/2020"
        'Label12
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(9, 28)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(183, 13)
        Me.Label12.TabIndex = 86
        Me.Label12.Text = "Data riferimento ................................."
        'Button17
        Me.Button17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button17.ForeColor = System.Drawing.Color.Purple
        Me.Button17.Image = CType(resources.GetObject("Button17.Image"), System.Drawing.Image)
        Me.Button17.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button17.Location = New System.Drawing.Point(6, 52)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(186, 39)
        Me.Button17.TabIndex = 85
        Me.Button17.Text = "Posizione finanziaria netta"
        Me.Button17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'GroupBox10
        Me.GroupBox10.Controls.Add(Me.Button32)
        Me.GroupBox10.Controls.Add(Me.GroupBox11)
        Me.GroupBox10.Controls.Add(Me.TextBox2)
        Me.GroupBox10.Controls.Add(Me.Label18)
        Me.GroupBox10.Controls.Add(Me.ComboBox4)
        Me.GroupBox10.Controls.Add(Me.Label15)
        Me.GroupBox10.Controls.Add(Me.ComboBox3)
        Me.GroupBox10.Controls.Add(Me.Label14)
        Me.GroupBox10.Location = New System.Drawing.Point(607, 514)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(522, 148)
        Me.GroupBox10.TabIndex = 90
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Calcolo interessi intragruppo"
        'Button32
        Me.Button32.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button32.Image = CType(resources.GetObject("Button32.Image"), System.Drawing.Image)
        Me.Button32.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button32.Location = New System.Drawing.Point(158, 92)
        Me.Button32.Name = "Button32"
        Me.Button32.Size = New System.Drawing.Size(129, 39)
        Me.Button32.TabIndex = 94
        Me.Button32.Text = "Check movimenti"
        Me.Button32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'GroupBox11
        Me.GroupBox11.Controls.Add(Me.CheckBox1)
        Me.GroupBox11.Controls.Add(Me.Button23)
        Me.GroupBox11.Controls.Add(Me.Button24)
        Me.GroupBox11.Location = New System.Drawing.Point(293, 56)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(219, 86)
        Me.GroupBox11.TabIndex = 93
        Me.GroupBox11.TabStop = False
        'CheckBox1
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(6, 19)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(98, 17)
        Me.CheckBox1.TabIndex = 92
        Me.CheckBox1.Text = "Calcola Budget"
        Me.CheckBox1.UseVisualStyleBackColor = True
        'Button23
        Me.Button23.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button23.Image = CType(resources.GetObject("Button23.Image"), System.Drawing.Image)
        Me.Button23.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button23.Location = New System.Drawing.Point(126, 36)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(83, 39)
        Me.Button23.TabIndex = 90
        Me.Button23.Text = "Calcola"
        Me.Button23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button24
        Me.Button24.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button24.Image = CType(resources.GetObject("Button24.Image"), System.Drawing.Image)
        Me.Button24.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button24.Location = New System.Drawing.Point(6, 36)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(114, 39)
        Me.Button24.TabIndex = 91
        Me.Button24.Text = "Estratto conto"
        Me.Button24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'TextBox2
        Me.TextBox2.Location = New System.Drawing.Point(80, 78)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(46, 20)
        Me.TextBox2.TabIndex = 89
        Me.TextBox2.Text = "5,0"
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Label18
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(12, 79)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(90, 13)
        Me.Label18.TabIndex = 88
        Me.Label18.Text = "Tasso ................."
        'ComboBox4
        Me.ComboBox4.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBox4.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox4.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBox4.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox4.FormattingEnabled = True
        Me.ComboBox4.Location = New System.Drawing.Point(80, 50)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(78, 22)
        Me.ComboBox4.Sorted = True
        Me.ComboBox4.TabIndex = 71
        'Label15
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(13, 51)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(80, 13)
        Me.Label15.TabIndex = 72
        Me.Label15.Text = "Anno ..............."
        'ComboBox3
        Me.ComboBox3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBox3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox3.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Location = New System.Drawing.Point(80, 22)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(432, 22)
        Me.ComboBox3.Sorted = True
        Me.ComboBox3.TabIndex = 69
        'Label14
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 25)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(77, 13)
        Me.Label14.TabIndex = 70
        Me.Label14.Text = "Conto ............."
        'GroupBox12
        Me.GroupBox12.Controls.Add(Me.Button30)
        Me.GroupBox12.Controls.Add(Me.Button31)
        Me.GroupBox12.Location = New System.Drawing.Point(18, 543)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(272, 134)
        Me.GroupBox12.TabIndex = 93
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Analisi dei crediti da clienti"
        'Button30
        Me.Button30.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button30.Image = CType(resources.GetObject("Button30.Image"), System.Drawing.Image)
        Me.Button30.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button30.Location = New System.Drawing.Point(84, 80)
        Me.Button30.Name = "Button30"
        Me.Button30.Size = New System.Drawing.Size(170, 39)
        Me.Button30.TabIndex = 93
        Me.Button30.Text = "Estratto conto sintetico"
        Me.Button30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button30.Visible = False
        'Button31
        Me.Button31.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button31.Image = CType(resources.GetObject("Button31.Image"), System.Drawing.Image)
        Me.Button31.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button31.Location = New System.Drawing.Point(84, 27)
        Me.Button31.Name = "Button31"
        Me.Button31.Size = New System.Drawing.Size(170, 39)
        Me.Button31.TabIndex = 92
        Me.Button31.Text = "Estratto conto dettagliato"
        Me.Button31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button35
        Me.Button35.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button35.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button35.Location = New System.Drawing.Point(354, 577)
        Me.Button35.Name = "Button35"
        Me.Button35.Size = New System.Drawing.Size(182, 39)
        Me.Button35.TabIndex = 94
        Me.Button35.Text = "Test scrittura previsionali in MAGO"
        Me.Button35.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button36
        Me.Button36.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button36.ForeColor = System.Drawing.Color.Teal
        Me.Button36.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button36.Location = New System.Drawing.Point(354, 524)
        Me.Button36.Name = "Button36"
        Me.Button36.Size = New System.Drawing.Size(211, 39)
        Me.Button36.TabIndex = 95
        Me.Button36.Text = "Genera scritture previsionali per bilanci"
        Me.Button36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'ComboBox5
        Me.ComboBox5.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBox5.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox5.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBox5.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox5.FormattingEnabled = True
        Me.ComboBox5.Location = New System.Drawing.Point(396, 493)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(78, 22)
        Me.ComboBox5.Sorted = True
        Me.ComboBox5.TabIndex = 96
        'Label19
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(361, 493)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(80, 13)
        Me.Label19.TabIndex = 97
        Me.Label19.Text = "Anno ..............."
        'ComboBox6
        Me.ComboBox6.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBox6.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox6.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBox6.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox6.FormattingEnabled = True
        Me.ComboBox6.Location = New System.Drawing.Point(514, 493)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.Size = New System.Drawing.Size(51, 22)
        Me.ComboBox6.TabIndex = 98
        'Label20
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(479, 493)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(81, 13)
        Me.Label20.TabIndex = 99
        Me.Label20.Text = "Mese ..............."
        'Button38
        Me.Button38.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button38.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button38.Location = New System.Drawing.Point(354, 622)
        Me.Button38.Name = "Button38"
        Me.Button38.Size = New System.Drawing.Size(182, 39)
        Me.Button38.TabIndex = 100
        Me.Button38.Text = "Test Riepilogo commesse"
        Me.Button38.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button45
        Me.Button45.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button45.Image = CType(resources.GetObject("Button45.Image"), System.Drawing.Image)
        Me.Button45.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button45.Location = New System.Drawing.Point(1156, 542)
        Me.Button45.Name = "Button45"
        Me.Button45.Size = New System.Drawing.Size(198, 36)
        Me.Button45.TabIndex = 92
        Me.Button45.Text = "             Copia nella clipboard ultima query"
        Me.Button45.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button45.Visible = False
        'Button27
        Me.Button27.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button27.Image = CType(resources.GetObject("Button27.Image"), System.Drawing.Image)
        Me.Button27.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button27.Location = New System.Drawing.Point(1157, 289)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(185, 39)
        Me.Button27.TabIndex = 91
        Me.Button27.Text = "Consolidato (Test)"
        Me.Button27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button14
        Me.Button14.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button14.Image = CType(resources.GetObject("Button14.Image"), System.Drawing.Image)
        Me.Button14.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button14.Location = New System.Drawing.Point(1156, 592)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(198, 36)
        Me.Button14.TabIndex = 86
        Me.Button14.Text = "Esporta dati ultima stampa"
        Me.Button14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button6
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.ForeColor = System.Drawing.Color.Green
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button6.Location = New System.Drawing.Point(1151, 480)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(248, 39)
        Me.Button6.TabIndex = 82
        Me.Button6.Text = "Forecast YTD per trimestre"
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button6.Visible = False
        'Button5
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button5.Location = New System.Drawing.Point(162, 396)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(113, 39)
        Me.Button5.TabIndex = 81
        Me.Button5.Text = "Bilancio CEE"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button1
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(24, 396)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(113, 39)
        Me.Button1.TabIndex = 77
        Me.Button1.Text = "Forecast YTD"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'CmdFine
        Me.CmdFine.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdFine.Image = CType(resources.GetObject("CmdFine.Image"), System.Drawing.Image)
        Me.CmdFine.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CmdFine.Location = New System.Drawing.Point(1276, 634)
        Me.CmdFine.Name = "CmdFine"
        Me.CmdFine.Size = New System.Drawing.Size(78, 39)
        Me.CmdFine.TabIndex = 76
        Me.CmdFine.Text = "Fine" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.CmdFine.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button39
        Me.Button39.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button39.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button39.Location = New System.Drawing.Point(354, 667)
        Me.Button39.Name = "Button39"
        Me.Button39.Size = New System.Drawing.Size(182, 39)
        Me.Button39.TabIndex = 101
        Me.Button39.Text = "Test Riepilogo commesse (grafico)"
        Me.Button39.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Button40
        Me.Button40.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button40.Image = CType(resources.GetObject("Button40.Image"), System.Drawing.Image)
        Me.Button40.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button40.Location = New System.Drawing.Point(24, 455)
        Me.Button40.Name = "Button40"
        Me.Button40.Size = New System.Drawing.Size(251, 36)
        Me.Button40.TabIndex = 102
        Me.Button40.Text = "A G I C A P"
        Me.Button40.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Frm_ReportsBCo
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1382, 716)
        Me.Controls.Add(Me.Button40)
        Me.Controls.Add(Me.Button39)
        Me.Controls.Add(Me.Button38)
        Me.Controls.Add(Me.ComboBox6)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.ComboBox5)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Button36)
        Me.Controls.Add(Me.Button35)
        Me.Controls.Add(Me.GroupBox12)
        Me.Controls.Add(Me.Button45)
        Me.Controls.Add(Me.Button27)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CmdFine)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "Frm_ReportsBCo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Reports BCo"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
