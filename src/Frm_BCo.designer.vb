Partial Class Frm_BCo
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_BCo))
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
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.TextBoxPdCNew = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.CmdMovNonAssociati = New System.Windows.Forms.Button()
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
        Me.ServiziToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GeneraRiscontiProvvisoriToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AllineaBudgetgeneraBudgetInizioAnnoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GeneraNuovoBudgetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GeneraSingoloBudgetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreaArchivioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CancellaArchivioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GestioneDirettaDelleTabelleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerificaNumerazioniContiContabiliToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.GeneraBilancioPerPROFISToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.GestioneScritturePerConsolidatoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AssociazioneScrittureAnaliticaAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AssociaScrittureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.GestioneTabellaContropartiteStatoPatrimonialeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GestioneMastroClientiEFornitoriIntercompanyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GestioneTabellaContiImpropriregstrazioneInteressiSuBCoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BCoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BCToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BCoStoricoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.PlanQuinquennaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoMovimentiNonAssociatiToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoContiperControlloNonRiclassificatiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RiepilogoVociTempiToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoCompletoTempiToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CommesseConScrittureDaAssociareToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfrontoAnaliticaPrimanotaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ControlloDigitazioneDateInizioCompetenzaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoScrittureNonAssociabilianaliticaVociDelBCoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoScrittureNonAssociabiliPerMancanzaVoceNelBCoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoScrittureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoVociTempiDaspalmareToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoVociAgganciabiliPerNumeroTargaVeicoloToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoScrittureSenzaImportoPerAnaliticaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ControlloErroriAssociazioneScrittureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestDispalmaAutomaticoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportazioniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportaBudgetDaExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mnu_PianoDeiConti = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportazioneScrittureContabiliToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerificaAssociazionericlassificazioneContiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CambiaDataAdUnaArchiviazioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportazioneMovimentiImpropriPerCalcoloInteressiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportazioneMovimentiBancaPerCashFlowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportazioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportazioneToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PartiteAperteClientiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MovimentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.AnalisiRiclassificaContabilitàIndustrialeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnalisiRiclassificaReportPLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerificaAssociazioneContiConCentroDiCostoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.CmdManFin = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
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
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.Button25 = New System.Windows.Forms.Button()
        Me.Button26 = New System.Windows.Forms.Button()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Button27 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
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
        Me.ComboBox2.Location = New System.Drawing.Point(457, 37)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(119, 22)
        Me.ComboBox2.Sorted = True
        Me.ComboBox2.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(387, 39)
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
        Me.ComboBox1.Location = New System.Drawing.Point(67, 37)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(170, 21)
        Me.ComboBox1.Sorted = True
        Me.ComboBox1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 59
        Me.Label1.Text = "Azienda ......."
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ListView1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.MediumBlue
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(4, 81)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(952, 286)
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
        Me.ComboBox3.Location = New System.Drawing.Point(291, 37)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(90, 22)
        Me.ComboBox3.Sorted = True
        Me.ComboBox3.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(242, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 64
        Me.Label3.Text = "Anno ......."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(7, 65)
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
        Me.ListView2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView2.ForeColor = System.Drawing.Color.MediumBlue
        Me.ListView2.FullRowSelect = True
        Me.ListView2.GridLines = True
        Me.ListView2.HideSelection = False
        Me.ListView2.Location = New System.Drawing.Point(1, 393)
        Me.ListView2.MultiSelect = False
        Me.ListView2.Name = "ListView2"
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
        Me.Label7.Location = New System.Drawing.Point(969, 62)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(222, 15)
        Me.Label7.TabIndex = 72
        Me.Label7.Text = "Movimenti contabili da associare:"
        '
        'ListView4
        '
        Me.ListView4.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ListView4.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView4.ForeColor = System.Drawing.Color.MediumBlue
        Me.ListView4.FullRowSelect = True
        Me.ListView4.GridLines = True
        Me.ListView4.HideSelection = False
        Me.ListView4.Location = New System.Drawing.Point(964, 81)
        Me.ListView4.Name = "ListView4"
        Me.ListView4.ShowItemToolTips = True
        Me.ListView4.Size = New System.Drawing.Size(691, 230)
        Me.ListView4.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView4.TabIndex = 71
        Me.ListView4.UseCompatibleStateImageBehavior = False
        Me.ListView4.View = System.Windows.Forms.View.Details
        '
        'ListView5
        '
        Me.ListView5.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.ListView5.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView5.ForeColor = System.Drawing.Color.MediumBlue
        Me.ListView5.FullRowSelect = True
        Me.ListView5.GridLines = True
        Me.ListView5.HideSelection = False
        Me.ListView5.Location = New System.Drawing.Point(964, 393)
        Me.ListView5.Name = "ListView5"
        Me.ListView5.ShowItemToolTips = True
        Me.ListView5.Size = New System.Drawing.Size(691, 350)
        Me.ListView5.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView5.TabIndex = 74
        Me.ListView5.UseCompatibleStateImageBehavior = False
        Me.ListView5.View = System.Windows.Forms.View.Details
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.Green
        Me.Button1.Location = New System.Drawing.Point(1096, 317)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(110, 27)
        Me.Button1.TabIndex = 75
        Me.Button1.Text = "Seleziona tutto"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(969, 375)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(197, 15)
        Me.Label8.TabIndex = 76
        Me.Label8.Text = "Movimenti contabili associati:"
        '
        'Button2
        '
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.ForeColor = System.Drawing.Color.Green
        Me.Button2.Location = New System.Drawing.Point(1212, 317)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(94, 27)
        Me.Button2.TabIndex = 77
        Me.Button2.Text = "Deseleziona"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.ForeColor = System.Drawing.Color.Green
        Me.Button4.Location = New System.Drawing.Point(1312, 317)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(146, 27)
        Me.Button4.TabIndex = 78
        Me.Button4.Text = "Associa righe selezionate"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.ForeColor = System.Drawing.Color.Green
        Me.Button5.Location = New System.Drawing.Point(964, 751)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(142, 27)
        Me.Button5.TabIndex = 79
        Me.Button5.Text = "Sgancia righe"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.ForeColor = System.Drawing.Color.Green
        Me.Button6.Location = New System.Drawing.Point(1108, 751)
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
        'Button7
        '
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Location = New System.Drawing.Point(1415, 786)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(142, 31)
        Me.Button7.TabIndex = 174
        Me.Button7.Text = "Genera nuovo budget"
        Me.Button7.UseVisualStyleBackColor = True
        Me.Button7.Visible = False
        '
        'Button8
        '
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Location = New System.Drawing.Point(1415, 752)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(142, 21)
        Me.Button8.TabIndex = 175
        Me.Button8.Text = "Genera voci base"
        Me.Button8.UseVisualStyleBackColor = True
        Me.Button8.Visible = False
        '
        'ComboBox4
        '
        Me.ComboBox4.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.ComboBox4.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ComboBox4.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ComboBox4.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox4.FormattingEnabled = True
        Me.ComboBox4.Location = New System.Drawing.Point(1415, 774)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(90, 22)
        Me.ComboBox4.Sorted = True
        Me.ComboBox4.TabIndex = 176
        Me.ComboBox4.Visible = False
        '
        'TextBoxPdCNew
        '
        Me.TextBoxPdCNew.Location = New System.Drawing.Point(1365, 27)
        Me.TextBoxPdCNew.Name = "TextBoxPdCNew"
        Me.TextBoxPdCNew.Size = New System.Drawing.Size(211, 20)
        Me.TextBoxPdCNew.TabIndex = 178
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(1292, 30)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(197, 17)
        Me.Label20.TabIndex = 179
        Me.Label20.Text = "PdC new ..................................."
        '
        'CmdMovNonAssociati
        '
        Me.CmdMovNonAssociati.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdMovNonAssociati.Location = New System.Drawing.Point(962, 802)
        Me.CmdMovNonAssociati.Name = "CmdMovNonAssociati"
        Me.CmdMovNonAssociati.Size = New System.Drawing.Size(142, 40)
        Me.CmdMovNonAssociati.TabIndex = 182
        Me.CmdMovNonAssociati.Text = "Movimenti non associati"
        Me.CmdMovNonAssociati.UseVisualStyleBackColor = True
        Me.CmdMovNonAssociati.Visible = False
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
        Me.ComboBoxModificaAC.Location = New System.Drawing.Point(89, 107)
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
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Info
        Me.MenuStrip1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ServiziToolStripMenuItem, Me.ReportsToolStripMenuItem, Me.CheckToolStripMenuItem, Me.ImportazioniToolStripMenuItem, Me.BCToolStripMenuItem})
        Me.MenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.MdiWindowListItem = Me.ServiziToolStripMenuItem
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1663, 24)
        Me.MenuStrip1.TabIndex = 190
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ServiziToolStripMenuItem
        '
        Me.ServiziToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.GeneraRiscontiProvvisoriToolStripMenuItem, Me.ToolStripMenuItem12, Me.ToolStripSeparator1, Me.AllineaBudgetgeneraBudgetInizioAnnoToolStripMenuItem, Me.GeneraNuovoBudgetToolStripMenuItem, Me.GeneraSingoloBudgetToolStripMenuItem, Me.ToolStripSeparator2, Me.ToolStripMenuItem2, Me.GestioneDirettaDelleTabelleToolStripMenuItem, Me.VerificaNumerazioniContiContabiliToolStripMenuItem, Me.ToolStripMenuItem4, Me.ToolStripMenuItem9, Me.GeneraBilancioPerPROFISToolStripMenuItem, Me.ToolStripSeparator3, Me.GestioneScritturePerConsolidatoToolStripMenuItem, Me.ToolStripSeparator8, Me.ToolStripMenuItem8, Me.AssociazioneScrittureAnaliticaAToolStripMenuItem, Me.AssociaScrittureToolStripMenuItem, Me.ToolStripMenuItem14, Me.ToolStripSeparator9, Me.GestioneTabellaContropartiteStatoPatrimonialeToolStripMenuItem, Me.GestioneMastroClientiEFornitoriIntercompanyToolStripMenuItem, Me.GestioneTabellaContiImpropriregstrazioneInteressiSuBCoToolStripMenuItem, Me.ToolStripSeparator11, Me.ToolStripMenuItem15})
        Me.ServiziToolStripMenuItem.Name = "ServiziToolStripMenuItem"
        Me.ServiziToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.ServiziToolStripMenuItem.Text = "Servizi"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Image = CType(resources.GetObject("ToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(398, 22)
        Me.ToolStripMenuItem1.Text = "Assegna/Gestisci competenze"
        '
        'GeneraRiscontiProvvisoriToolStripMenuItem
        '
        Me.GeneraRiscontiProvvisoriToolStripMenuItem.Image = CType(resources.GetObject("GeneraRiscontiProvvisoriToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GeneraRiscontiProvvisoriToolStripMenuItem.Name = "GeneraRiscontiProvvisoriToolStripMenuItem"
        Me.GeneraRiscontiProvvisoriToolStripMenuItem.Size = New System.Drawing.Size(398, 22)
        Me.GeneraRiscontiProvvisoriToolStripMenuItem.Text = "Genera risconti provvisori"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(398, 22)
        Me.ToolStripMenuItem12.Text = "Cancellazione risconti errati"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(395, 6)
        '
        'AllineaBudgetgeneraBudgetInizioAnnoToolStripMenuItem
        '
        Me.AllineaBudgetgeneraBudgetInizioAnnoToolStripMenuItem.Image = CType(resources.GetObject("AllineaBudgetgeneraBudgetInizioAnnoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AllineaBudgetgeneraBudgetInizioAnnoToolStripMenuItem.Name = "AllineaBudgetgeneraBudgetInizioAnnoToolStripMenuItem"
        Me.AllineaBudgetgeneraBudgetInizioAnnoToolStripMenuItem.Size = New System.Drawing.Size(398, 22)
        Me.AllineaBudgetgeneraBudgetInizioAnnoToolStripMenuItem.Text = "Allinea budget (genera budget inizio anno)"
        '
        'GeneraNuovoBudgetToolStripMenuItem
        '
        Me.GeneraNuovoBudgetToolStripMenuItem.Image = CType(resources.GetObject("GeneraNuovoBudgetToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GeneraNuovoBudgetToolStripMenuItem.Name = "GeneraNuovoBudgetToolStripMenuItem"
        Me.GeneraNuovoBudgetToolStripMenuItem.Size = New System.Drawing.Size(398, 22)
        Me.GeneraNuovoBudgetToolStripMenuItem.Text = "Genera nuovo budget"
        '
        'GeneraSingoloBudgetToolStripMenuItem
        '
        Me.GeneraSingoloBudgetToolStripMenuItem.Name = "GeneraSingoloBudgetToolStripMenuItem"
        Me.GeneraSingoloBudgetToolStripMenuItem.Size = New System.Drawing.Size(398, 22)
        Me.GeneraSingoloBudgetToolStripMenuItem.Text = "Genera nuovo budget singolo conto"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(395, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreaArchivioToolStripMenuItem, Me.CancellaArchivioToolStripMenuItem})
        Me.ToolStripMenuItem2.Image = CType(resources.GetObject("ToolStripMenuItem2.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(398, 22)
        Me.ToolStripMenuItem2.Text = "Archiviazione"
        '
        'CreaArchivioToolStripMenuItem
        '
        Me.CreaArchivioToolStripMenuItem.Name = "CreaArchivioToolStripMenuItem"
        Me.CreaArchivioToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.CreaArchivioToolStripMenuItem.Text = "Crea archivio"
        '
        'CancellaArchivioToolStripMenuItem
        '
        Me.CancellaArchivioToolStripMenuItem.Name = "CancellaArchivioToolStripMenuItem"
        Me.CancellaArchivioToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.CancellaArchivioToolStripMenuItem.Text = "Cancella Archivio"
        '
        'GestioneDirettaDelleTabelleToolStripMenuItem
        '
        Me.GestioneDirettaDelleTabelleToolStripMenuItem.Name = "GestioneDirettaDelleTabelleToolStripMenuItem"
        Me.GestioneDirettaDelleTabelleToolStripMenuItem.Size = New System.Drawing.Size(398, 22)
        Me.GestioneDirettaDelleTabelleToolStripMenuItem.Text = "Gestione diretta delle tabelle"
        '
        'VerificaNumerazioniContiContabiliToolStripMenuItem
        '
        Me.VerificaNumerazioniContiContabiliToolStripMenuItem.Name = "VerificaNumerazioniContiContabiliToolStripMenuItem"
        Me.VerificaNumerazioniContiContabiliToolStripMenuItem.Size = New System.Drawing.Size(398, 22)
        Me.VerificaNumerazioniContiContabiliToolStripMenuItem.Text = "Verifica numerazione conti contabili"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(398, 22)
        Me.ToolStripMenuItem4.Text = "Verifica descrizione conti"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(398, 22)
        Me.ToolStripMenuItem9.Text = "Elenco conti contabili per azienda"
        '
        'GeneraBilancioPerPROFISToolStripMenuItem
        '
        Me.GeneraBilancioPerPROFISToolStripMenuItem.Name = "GeneraBilancioPerPROFISToolStripMenuItem"
        Me.GeneraBilancioPerPROFISToolStripMenuItem.Size = New System.Drawing.Size(398, 22)
        Me.GeneraBilancioPerPROFISToolStripMenuItem.Text = "Genera bilancio per PROFIS"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(395, 6)
        '
        'GestioneScritturePerConsolidatoToolStripMenuItem
        '
        Me.GestioneScritturePerConsolidatoToolStripMenuItem.Name = "GestioneScritturePerConsolidatoToolStripMenuItem"
        Me.GestioneScritturePerConsolidatoToolStripMenuItem.Size = New System.Drawing.Size(398, 22)
        Me.GestioneScritturePerConsolidatoToolStripMenuItem.Text = "Gestione scritture per consolidato"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(395, 6)
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(398, 22)
        Me.ToolStripMenuItem8.Text = "Creazione automatica dei risconti di tutte le società"
        '
        'AssociazioneScrittureAnaliticaAToolStripMenuItem
        '
        Me.AssociazioneScrittureAnaliticaAToolStripMenuItem.Name = "AssociazioneScrittureAnaliticaAToolStripMenuItem"
        Me.AssociazioneScrittureAnaliticaAToolStripMenuItem.Size = New System.Drawing.Size(398, 22)
        Me.AssociazioneScrittureAnaliticaAToolStripMenuItem.Text = "Associazione scritture analitica a Voci del BCo"
        '
        'AssociaScrittureToolStripMenuItem
        '
        Me.AssociaScrittureToolStripMenuItem.Name = "AssociaScrittureToolStripMenuItem"
        Me.AssociaScrittureToolStripMenuItem.Size = New System.Drawing.Size(398, 22)
        Me.AssociaScrittureToolStripMenuItem.Text = "Associa scritture multiple"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(398, 22)
        Me.ToolStripMenuItem14.Text = "Associa scritture per numero ID (test)"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(395, 6)
        '
        'GestioneTabellaContropartiteStatoPatrimonialeToolStripMenuItem
        '
        Me.GestioneTabellaContropartiteStatoPatrimonialeToolStripMenuItem.Name = "GestioneTabellaContropartiteStatoPatrimonialeToolStripMenuItem"
        Me.GestioneTabellaContropartiteStatoPatrimonialeToolStripMenuItem.Size = New System.Drawing.Size(398, 22)
        Me.GestioneTabellaContropartiteStatoPatrimonialeToolStripMenuItem.Text = "Gestione tabella contropartite stato patrimoniale"
        '
        'GestioneMastroClientiEFornitoriIntercompanyToolStripMenuItem
        '
        Me.GestioneMastroClientiEFornitoriIntercompanyToolStripMenuItem.Name = "GestioneMastroClientiEFornitoriIntercompanyToolStripMenuItem"
        Me.GestioneMastroClientiEFornitoriIntercompanyToolStripMenuItem.Size = New System.Drawing.Size(398, 22)
        Me.GestioneMastroClientiEFornitoriIntercompanyToolStripMenuItem.Text = "Gestione mastro clienti e fornitori intercompany"
        '
        'GestioneTabellaContiImpropriregstrazioneInteressiSuBCoToolStripMenuItem
        '
        Me.GestioneTabellaContiImpropriregstrazioneInteressiSuBCoToolStripMenuItem.Name = "GestioneTabellaContiImpropriregstrazioneInteressiSuBCoToolStripMenuItem"
        Me.GestioneTabellaContiImpropriregstrazioneInteressiSuBCoToolStripMenuItem.Size = New System.Drawing.Size(398, 22)
        Me.GestioneTabellaContiImpropriregstrazioneInteressiSuBCoToolStripMenuItem.Text = "Gestione tabella conti impropri (regstrazione interessi su BCo)"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(395, 6)
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(398, 22)
        Me.ToolStripMenuItem15.Text = "Generazione automatica righe in BCo per contabilità BC"
        '
        'ReportsToolStripMenuItem
        '
        Me.ReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BCoToolStripMenuItem, Me.BCToolStripMenuItem1, Me.BCoStoricoToolStripMenuItem, Me.ToolStripSeparator7, Me.PlanQuinquennaleToolStripMenuItem})
        Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
        Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.ReportsToolStripMenuItem.Text = "Reports"
        '
        'BCoToolStripMenuItem
        '
        Me.BCoToolStripMenuItem.Name = "BCoToolStripMenuItem"
        Me.BCoToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.BCoToolStripMenuItem.Text = "BCo"
        '
        'BCToolStripMenuItem1
        '
        Me.BCToolStripMenuItem1.Name = "BCToolStripMenuItem1"
        Me.BCToolStripMenuItem1.Size = New System.Drawing.Size(173, 22)
        Me.BCToolStripMenuItem1.Text = "BC"
        '
        'BCoStoricoToolStripMenuItem
        '
        Me.BCoStoricoToolStripMenuItem.Name = "BCoStoricoToolStripMenuItem"
        Me.BCoStoricoToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.BCoStoricoToolStripMenuItem.Text = "BCo storico"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(170, 6)
        '
        'PlanQuinquennaleToolStripMenuItem
        '
        Me.PlanQuinquennaleToolStripMenuItem.Name = "PlanQuinquennaleToolStripMenuItem"
        Me.PlanQuinquennaleToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.PlanQuinquennaleToolStripMenuItem.Text = "Plan quinquennale"
        '
        'CheckToolStripMenuItem
        '
        Me.CheckToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem11, Me.ConfrontoAnaliticaPrimanotaToolStripMenuItem, Me.ControlloDigitazioneDateInizioCompetenzaToolStripMenuItem, Me.ToolStripMenuItem13, Me.ElencoScrittureNonAssociabilianaliticaVociDelBCoToolStripMenuItem, Me.ElencoScrittureNonAssociabiliPerMancanzaVoceNelBCoToolStripMenuItem, Me.ElencoScrittureToolStripMenuItem, Me.ElencoVociTempiDaspalmareToolStripMenuItem, Me.ElencoVociAgganciabiliPerNumeroTargaVeicoloToolStripMenuItem, Me.ElencoScrittureSenzaImportoPerAnaliticaToolStripMenuItem, Me.ToolStripSeparator10, Me.ControlloErroriAssociazioneScrittureToolStripMenuItem, Me.TestDispalmaAutomaticoToolStripMenuItem})
        Me.CheckToolStripMenuItem.Name = "CheckToolStripMenuItem"
        Me.CheckToolStripMenuItem.Size = New System.Drawing.Size(65, 20)
        Me.CheckToolStripMenuItem.Text = "Check(s)"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ElencoMovimentiNonAssociatiToolStripMenuItem1, Me.ElencoContiperControlloNonRiclassificatiToolStripMenuItem, Me.RiepilogoVociTempiToolStripMenuItem1, Me.ElencoCompletoTempiToolStripMenuItem1, Me.CommesseConScrittureDaAssociareToolStripMenuItem1})
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(385, 22)
        Me.ToolStripMenuItem11.Text = "Per singola Azienda"
        '
        'ElencoMovimentiNonAssociatiToolStripMenuItem1
        '
        Me.ElencoMovimentiNonAssociatiToolStripMenuItem1.Name = "ElencoMovimentiNonAssociatiToolStripMenuItem1"
        Me.ElencoMovimentiNonAssociatiToolStripMenuItem1.Size = New System.Drawing.Size(306, 22)
        Me.ElencoMovimentiNonAssociatiToolStripMenuItem1.Text = "Elenco movimenti non associati"
        '
        'ElencoContiperControlloNonRiclassificatiToolStripMenuItem
        '
        Me.ElencoContiperControlloNonRiclassificatiToolStripMenuItem.Name = "ElencoContiperControlloNonRiclassificatiToolStripMenuItem"
        Me.ElencoContiperControlloNonRiclassificatiToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        Me.ElencoContiperControlloNonRiclassificatiToolStripMenuItem.Text = "Elenco conti (per controllo non riclassificati)"
        '
        'RiepilogoVociTempiToolStripMenuItem1
        '
        Me.RiepilogoVociTempiToolStripMenuItem1.Name = "RiepilogoVociTempiToolStripMenuItem1"
        Me.RiepilogoVociTempiToolStripMenuItem1.Size = New System.Drawing.Size(306, 22)
        Me.RiepilogoVociTempiToolStripMenuItem1.Text = "Riepilogo Voci/Tempi"
        '
        'ElencoCompletoTempiToolStripMenuItem1
        '
        Me.ElencoCompletoTempiToolStripMenuItem1.Name = "ElencoCompletoTempiToolStripMenuItem1"
        Me.ElencoCompletoTempiToolStripMenuItem1.Size = New System.Drawing.Size(306, 22)
        Me.ElencoCompletoTempiToolStripMenuItem1.Text = "Elenco completo tempi"
        '
        'CommesseConScrittureDaAssociareToolStripMenuItem1
        '
        Me.CommesseConScrittureDaAssociareToolStripMenuItem1.Name = "CommesseConScrittureDaAssociareToolStripMenuItem1"
        Me.CommesseConScrittureDaAssociareToolStripMenuItem1.Size = New System.Drawing.Size(306, 22)
        Me.CommesseConScrittureDaAssociareToolStripMenuItem1.Text = "Commesse con scritture da associare"
        '
        'ConfrontoAnaliticaPrimanotaToolStripMenuItem
        '
        Me.ConfrontoAnaliticaPrimanotaToolStripMenuItem.Name = "ConfrontoAnaliticaPrimanotaToolStripMenuItem"
        Me.ConfrontoAnaliticaPrimanotaToolStripMenuItem.Size = New System.Drawing.Size(385, 22)
        Me.ConfrontoAnaliticaPrimanotaToolStripMenuItem.Text = "Confronto analitica--> primanota"
        '
        'ControlloDigitazioneDateInizioCompetenzaToolStripMenuItem
        '
        Me.ControlloDigitazioneDateInizioCompetenzaToolStripMenuItem.Name = "ControlloDigitazioneDateInizioCompetenzaToolStripMenuItem"
        Me.ControlloDigitazioneDateInizioCompetenzaToolStripMenuItem.Size = New System.Drawing.Size(385, 22)
        Me.ControlloDigitazioneDateInizioCompetenzaToolStripMenuItem.Text = "Controllo digitazione date inizio competenza"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(385, 22)
        Me.ToolStripMenuItem13.Text = "Controllo differenze date di competenza"
        '
        'ElencoScrittureNonAssociabilianaliticaVociDelBCoToolStripMenuItem
        '
        Me.ElencoScrittureNonAssociabilianaliticaVociDelBCoToolStripMenuItem.Name = "ElencoScrittureNonAssociabilianaliticaVociDelBCoToolStripMenuItem"
        Me.ElencoScrittureNonAssociabilianaliticaVociDelBCoToolStripMenuItem.Size = New System.Drawing.Size(385, 22)
        Me.ElencoScrittureNonAssociabilianaliticaVociDelBCoToolStripMenuItem.Text = "Elenco scritture non associabili (analitica --> Voci del BCo)"
        '
        'ElencoScrittureNonAssociabiliPerMancanzaVoceNelBCoToolStripMenuItem
        '
        Me.ElencoScrittureNonAssociabiliPerMancanzaVoceNelBCoToolStripMenuItem.Name = "ElencoScrittureNonAssociabiliPerMancanzaVoceNelBCoToolStripMenuItem"
        Me.ElencoScrittureNonAssociabiliPerMancanzaVoceNelBCoToolStripMenuItem.Size = New System.Drawing.Size(385, 22)
        Me.ElencoScrittureNonAssociabiliPerMancanzaVoceNelBCoToolStripMenuItem.Text = "Elenco scritture non associabili per mancanza Voce nel BCo"
        '
        'ElencoScrittureToolStripMenuItem
        '
        Me.ElencoScrittureToolStripMenuItem.Name = "ElencoScrittureToolStripMenuItem"
        Me.ElencoScrittureToolStripMenuItem.Size = New System.Drawing.Size(385, 22)
        Me.ElencoScrittureToolStripMenuItem.Text = "Elenco scritture senza analitica"
        '
        'ElencoVociTempiDaspalmareToolStripMenuItem
        '
        Me.ElencoVociTempiDaspalmareToolStripMenuItem.Name = "ElencoVociTempiDaspalmareToolStripMenuItem"
        Me.ElencoVociTempiDaspalmareToolStripMenuItem.Size = New System.Drawing.Size(385, 22)
        Me.ElencoVociTempiDaspalmareToolStripMenuItem.Text = "Elenco Voci/Tempi da ""spalmare"""
        '
        'ElencoVociAgganciabiliPerNumeroTargaVeicoloToolStripMenuItem
        '
        Me.ElencoVociAgganciabiliPerNumeroTargaVeicoloToolStripMenuItem.Name = "ElencoVociAgganciabiliPerNumeroTargaVeicoloToolStripMenuItem"
        Me.ElencoVociAgganciabiliPerNumeroTargaVeicoloToolStripMenuItem.Size = New System.Drawing.Size(385, 22)
        Me.ElencoVociAgganciabiliPerNumeroTargaVeicoloToolStripMenuItem.Text = "Elenco Voci agganciabili per numero targa veicolo"
        '
        'ElencoScrittureSenzaImportoPerAnaliticaToolStripMenuItem
        '
        Me.ElencoScrittureSenzaImportoPerAnaliticaToolStripMenuItem.Name = "ElencoScrittureSenzaImportoPerAnaliticaToolStripMenuItem"
        Me.ElencoScrittureSenzaImportoPerAnaliticaToolStripMenuItem.Size = New System.Drawing.Size(385, 22)
        Me.ElencoScrittureSenzaImportoPerAnaliticaToolStripMenuItem.Text = "Elenco scritture senza importo per analitica"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(382, 6)
        '
        'ControlloErroriAssociazioneScrittureToolStripMenuItem
        '
        Me.ControlloErroriAssociazioneScrittureToolStripMenuItem.Name = "ControlloErroriAssociazioneScrittureToolStripMenuItem"
        Me.ControlloErroriAssociazioneScrittureToolStripMenuItem.Size = New System.Drawing.Size(385, 22)
        Me.ControlloErroriAssociazioneScrittureToolStripMenuItem.Text = "Controllo errori associazione scritture orfane"
        '
        'TestDispalmaAutomaticoToolStripMenuItem
        '
        Me.TestDispalmaAutomaticoToolStripMenuItem.Name = "TestDispalmaAutomaticoToolStripMenuItem"
        Me.TestDispalmaAutomaticoToolStripMenuItem.Size = New System.Drawing.Size(385, 22)
        Me.TestDispalmaAutomaticoToolStripMenuItem.Text = "Test di ""spalma"" automatico"
        '
        'ImportazioniToolStripMenuItem
        '
        Me.ImportazioniToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.ImportaBudgetDaExcelToolStripMenuItem})
        Me.ImportazioniToolStripMenuItem.Name = "ImportazioniToolStripMenuItem"
        Me.ImportazioniToolStripMenuItem.Size = New System.Drawing.Size(86, 20)
        Me.ImportazioniToolStripMenuItem.Text = "Importazioni"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(202, 22)
        Me.ToolStripMenuItem3.Text = "Cancellazione budget"
        '
        'ImportaBudgetDaExcelToolStripMenuItem
        '
        Me.ImportaBudgetDaExcelToolStripMenuItem.Name = "ImportaBudgetDaExcelToolStripMenuItem"
        Me.ImportaBudgetDaExcelToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ImportaBudgetDaExcelToolStripMenuItem.Text = "Importa budget da Excel"
        '
        'BCToolStripMenuItem
        '
        Me.BCToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mnu_PianoDeiConti, Me.ImportazioneScrittureContabiliToolStripMenuItem, Me.ToolStripMenuItem5, Me.ToolStripSeparator4, Me.ToolStripMenuItem6, Me.VerificaAssociazionericlassificazioneContiToolStripMenuItem, Me.CambiaDataAdUnaArchiviazioneToolStripMenuItem, Me.ToolStripMenuItem7, Me.ImportazioneMovimentiImpropriPerCalcoloInteressiToolStripMenuItem, Me.ImportazioneMovimentiBancaPerCashFlowToolStripMenuItem, Me.ImportazioneToolStripMenuItem, Me.ToolStripSeparator6, Me.ToolStripMenuItem10, Me.ToolStripSeparator5, Me.AnalisiRiclassificaContabilitàIndustrialeToolStripMenuItem, Me.AnalisiRiclassificaReportPLToolStripMenuItem, Me.VerificaAssociazioneContiConCentroDiCostoToolStripMenuItem})
        Me.BCToolStripMenuItem.Name = "BCToolStripMenuItem"
        Me.BCToolStripMenuItem.Size = New System.Drawing.Size(34, 20)
        Me.BCToolStripMenuItem.Text = "BC"
        '
        'Mnu_PianoDeiConti
        '
        Me.Mnu_PianoDeiConti.Name = "Mnu_PianoDeiConti"
        Me.Mnu_PianoDeiConti.Size = New System.Drawing.Size(401, 22)
        Me.Mnu_PianoDeiConti.Text = "Importazione piano dei conti"
        '
        'ImportazioneScrittureContabiliToolStripMenuItem
        '
        Me.ImportazioneScrittureContabiliToolStripMenuItem.Name = "ImportazioneScrittureContabiliToolStripMenuItem"
        Me.ImportazioneScrittureContabiliToolStripMenuItem.Size = New System.Drawing.Size(401, 22)
        Me.ImportazioneScrittureContabiliToolStripMenuItem.Text = "Importazione scritture contabili (Co.Ge.)"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(401, 22)
        Me.ToolStripMenuItem5.Text = "Importazione contabilità industriale"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(398, 6)
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(401, 22)
        Me.ToolStripMenuItem6.Text = "Importazione dati (Co.Ge.) in BCo"
        Me.ToolStripMenuItem6.Visible = False
        '
        'VerificaAssociazionericlassificazioneContiToolStripMenuItem
        '
        Me.VerificaAssociazionericlassificazioneContiToolStripMenuItem.Name = "VerificaAssociazionericlassificazioneContiToolStripMenuItem"
        Me.VerificaAssociazionericlassificazioneContiToolStripMenuItem.Size = New System.Drawing.Size(401, 22)
        Me.VerificaAssociazionericlassificazioneContiToolStripMenuItem.Text = "Verifica associazione/riclassificazione conti"
        Me.VerificaAssociazionericlassificazioneContiToolStripMenuItem.Visible = False
        '
        'CambiaDataAdUnaArchiviazioneToolStripMenuItem
        '
        Me.CambiaDataAdUnaArchiviazioneToolStripMenuItem.Name = "CambiaDataAdUnaArchiviazioneToolStripMenuItem"
        Me.CambiaDataAdUnaArchiviazioneToolStripMenuItem.Size = New System.Drawing.Size(401, 22)
        Me.CambiaDataAdUnaArchiviazioneToolStripMenuItem.Text = "Cambia data ad una archiviazione"
        Me.CambiaDataAdUnaArchiviazioneToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(401, 22)
        Me.ToolStripMenuItem7.Text = "Confronto CoGe -> Industriale"
        '
        'ImportazioneMovimentiImpropriPerCalcoloInteressiToolStripMenuItem
        '
        Me.ImportazioneMovimentiImpropriPerCalcoloInteressiToolStripMenuItem.Name = "ImportazioneMovimentiImpropriPerCalcoloInteressiToolStripMenuItem"
        Me.ImportazioneMovimentiImpropriPerCalcoloInteressiToolStripMenuItem.Size = New System.Drawing.Size(401, 22)
        Me.ImportazioneMovimentiImpropriPerCalcoloInteressiToolStripMenuItem.Text = "Importazione movimenti impropri per calcolo interessi"
        Me.ImportazioneMovimentiImpropriPerCalcoloInteressiToolStripMenuItem.Visible = False
        '
        'ImportazioneMovimentiBancaPerCashFlowToolStripMenuItem
        '
        Me.ImportazioneMovimentiBancaPerCashFlowToolStripMenuItem.Name = "ImportazioneMovimentiBancaPerCashFlowToolStripMenuItem"
        Me.ImportazioneMovimentiBancaPerCashFlowToolStripMenuItem.Size = New System.Drawing.Size(401, 22)
        Me.ImportazioneMovimentiBancaPerCashFlowToolStripMenuItem.Text = "Importazione movimenti banca per cash flow e conti impropri"
        Me.ImportazioneMovimentiBancaPerCashFlowToolStripMenuItem.Visible = False
        '
        'ImportazioneToolStripMenuItem
        '
        Me.ImportazioneToolStripMenuItem.Name = "ImportazioneToolStripMenuItem"
        Me.ImportazioneToolStripMenuItem.Size = New System.Drawing.Size(401, 22)
        Me.ImportazioneToolStripMenuItem.Text = "Importazione movimenti banca modalità ""Bianchi"""
        Me.ImportazioneToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(398, 6)
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportazioneToolStripMenuItem1, Me.PartiteAperteClientiToolStripMenuItem, Me.MovimentToolStripMenuItem})
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(401, 22)
        Me.ToolStripMenuItem10.Text = "Importazioni per cashflow"
        '
        'ImportazioneToolStripMenuItem1
        '
        Me.ImportazioneToolStripMenuItem1.Name = "ImportazioneToolStripMenuItem1"
        Me.ImportazioneToolStripMenuItem1.Size = New System.Drawing.Size(273, 22)
        Me.ImportazioneToolStripMenuItem1.Text = "Partite aperte fornitori"
        Me.ImportazioneToolStripMenuItem1.Visible = False
        '
        'PartiteAperteClientiToolStripMenuItem
        '
        Me.PartiteAperteClientiToolStripMenuItem.Name = "PartiteAperteClientiToolStripMenuItem"
        Me.PartiteAperteClientiToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.PartiteAperteClientiToolStripMenuItem.Text = "Partite aperte clienti"
        Me.PartiteAperteClientiToolStripMenuItem.Visible = False
        '
        'MovimentToolStripMenuItem
        '
        Me.MovimentToolStripMenuItem.Name = "MovimentToolStripMenuItem"
        Me.MovimentToolStripMenuItem.Size = New System.Drawing.Size(273, 22)
        Me.MovimentToolStripMenuItem.Text = "Movimenti banca (da Home banking)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(398, 6)
        '
        'AnalisiRiclassificaContabilitàIndustrialeToolStripMenuItem
        '
        Me.AnalisiRiclassificaContabilitàIndustrialeToolStripMenuItem.Name = "AnalisiRiclassificaContabilitàIndustrialeToolStripMenuItem"
        Me.AnalisiRiclassificaContabilitàIndustrialeToolStripMenuItem.Size = New System.Drawing.Size(401, 22)
        Me.AnalisiRiclassificaContabilitàIndustrialeToolStripMenuItem.Text = "Importazione definizione righe P&&L"
        '
        'AnalisiRiclassificaReportPLToolStripMenuItem
        '
        Me.AnalisiRiclassificaReportPLToolStripMenuItem.Name = "AnalisiRiclassificaReportPLToolStripMenuItem"
        Me.AnalisiRiclassificaReportPLToolStripMenuItem.Size = New System.Drawing.Size(401, 22)
        Me.AnalisiRiclassificaReportPLToolStripMenuItem.Text = "Analisi riclassifica report P&&L"
        '
        'VerificaAssociazioneContiConCentroDiCostoToolStripMenuItem
        '
        Me.VerificaAssociazioneContiConCentroDiCostoToolStripMenuItem.Name = "VerificaAssociazioneContiConCentroDiCostoToolStripMenuItem"
        Me.VerificaAssociazioneContiConCentroDiCostoToolStripMenuItem.Size = New System.Drawing.Size(401, 22)
        Me.VerificaAssociazioneContiConCentroDiCostoToolStripMenuItem.Text = "Verifica associazione Conti con Centro di Costo"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox1.Location = New System.Drawing.Point(847, 27)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(109, 17)
        Me.CheckBox1.TabIndex = 193
        Me.CheckBox1.Text = "Mostra tutti i conti"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(1401, 57)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(218, 20)
        Me.TextBox1.TabIndex = 194
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(966, 31)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(197, 17)
        Me.Label18.TabIndex = 195
        Me.Label18.Text = "Filtra NoteSTD ..................................."
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(730, 55)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(148, 20)
        Me.TextBox2.TabIndex = 197
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(684, 57)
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
        Me.RadioButton1.Location = New System.Drawing.Point(1247, 58)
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
        Me.RadioButton2.Location = New System.Drawing.Point(1354, 58)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(41, 17)
        Me.RadioButton2.TabIndex = 203
        Me.RadioButton2.Text = "Rif."
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Button20
        '
        Me.Button20.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button20.Image = CType(resources.GetObject("Button20.Image"), System.Drawing.Image)
        Me.Button20.Location = New System.Drawing.Point(887, 49)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(30, 24)
        Me.Button20.TabIndex = 199
        Me.Button20.TabStop = False
        '
        'Button18
        '
        Me.Button18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button18.Image = CType(resources.GetObject("Button18.Image"), System.Drawing.Image)
        Me.Button18.Location = New System.Drawing.Point(1625, 54)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(30, 24)
        Me.Button18.TabIndex = 196
        Me.Button18.TabStop = False
        '
        'Button19
        '
        Me.Button19.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button19.Image = CType(resources.GetObject("Button19.Image"), System.Drawing.Image)
        Me.Button19.Location = New System.Drawing.Point(926, 47)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(30, 28)
        Me.Button19.TabIndex = 192
        Me.Button19.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(904, 128)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(114, 64)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 191
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Visible = False
        '
        'Button17
        '
        Me.Button17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button17.Image = CType(resources.GetObject("Button17.Image"), System.Drawing.Image)
        Me.Button17.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button17.Location = New System.Drawing.Point(1233, 802)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(115, 40)
        Me.Button17.TabIndex = 188
        Me.Button17.Text = "Test risconti"
        Me.Button17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button17.Visible = False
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
        'Button16
        '
        Me.Button16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button16.Image = CType(resources.GetObject("Button16.Image"), System.Drawing.Image)
        Me.Button16.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button16.Location = New System.Drawing.Point(1354, 802)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(115, 40)
        Me.Button16.TabIndex = 186
        Me.Button16.Text = "Assegna competenze"
        Me.Button16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button16.Visible = False
        '
        'Button15
        '
        Me.Button15.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button15.Image = CType(resources.GetObject("Button15.Image"), System.Drawing.Image)
        Me.Button15.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button15.Location = New System.Drawing.Point(1112, 801)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(115, 40)
        Me.Button15.TabIndex = 185
        Me.Button15.Text = "Allinea budget"
        Me.Button15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button15.Visible = False
        '
        'CmdPdCCancella
        '
        Me.CmdPdCCancella.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdPdCCancella.Image = CType(resources.GetObject("CmdPdCCancella.Image"), System.Drawing.Image)
        Me.CmdPdCCancella.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CmdPdCCancella.Location = New System.Drawing.Point(1618, 24)
        Me.CmdPdCCancella.Name = "CmdPdCCancella"
        Me.CmdPdCCancella.Size = New System.Drawing.Size(30, 24)
        Me.CmdPdCCancella.TabIndex = 181
        Me.CmdPdCCancella.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CmdPdcNew
        '
        Me.CmdPdcNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdPdcNew.Image = CType(resources.GetObject("CmdPdcNew.Image"), System.Drawing.Image)
        Me.CmdPdcNew.Location = New System.Drawing.Point(1582, 24)
        Me.CmdPdcNew.Name = "CmdPdcNew"
        Me.CmdPdcNew.Size = New System.Drawing.Size(30, 24)
        Me.CmdPdcNew.TabIndex = 180
        Me.CmdPdcNew.TabStop = False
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
        Me.Button3.Location = New System.Drawing.Point(580, 34)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(30, 24)
        Me.Button3.TabIndex = 3
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(1610, 807)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(45, 13)
        Me.Label27.TabIndex = 204
        Me.Label27.Text = "Label27"
        '
        'Button21
        '
        Me.Button21.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button21.ForeColor = System.Drawing.Color.Red
        Me.Button21.Location = New System.Drawing.Point(1260, 749)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(142, 31)
        Me.Button21.TabIndex = 205
        Me.Button21.Text = "Cancella risconti"
        Me.Button21.UseVisualStyleBackColor = True
        '
        'Button22
        '
        Me.Button22.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button22.ForeColor = System.Drawing.Color.Red
        Me.Button22.Location = New System.Drawing.Point(1560, 317)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(91, 27)
        Me.Button22.TabIndex = 206
        Me.Button22.Text = "Associa per ID"
        Me.Button22.UseVisualStyleBackColor = True
        '
        'Button23
        '
        Me.Button23.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button23.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Button23.Location = New System.Drawing.Point(964, 317)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(126, 27)
        Me.Button23.TabIndex = 207
        Me.Button23.Text = "Refresh lista movimenti"
        Me.Button23.UseVisualStyleBackColor = True
        '
        'Button24
        '
        Me.Button24.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button24.ForeColor = System.Drawing.Color.Red
        Me.Button24.Location = New System.Drawing.Point(1471, 317)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(91, 27)
        Me.Button24.TabIndex = 208
        Me.Button24.Text = "Risconta"
        Me.Button24.UseVisualStyleBackColor = True
        '
        'Button25
        '
        Me.Button25.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button25.ForeColor = System.Drawing.Color.Red
        Me.Button25.Location = New System.Drawing.Point(1505, 350)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(114, 27)
        Me.Button25.TabIndex = 209
        Me.Button25.Text = "Cancella risconti"
        Me.Button25.UseVisualStyleBackColor = True
        '
        'Button26
        '
        Me.Button26.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button26.Image = CType(resources.GetObject("Button26.Image"), System.Drawing.Image)
        Me.Button26.Location = New System.Drawing.Point(616, 34)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(30, 24)
        Me.Button26.TabIndex = 210
        Me.Button26.TabStop = False
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(459, 63)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(115, 17)
        Me.CheckBox2.TabIndex = 211
        Me.CheckBox2.Text = "Tutte le commesse"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Button27
        '
        Me.Button27.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button27.Image = CType(resources.GetObject("Button27.Image"), System.Drawing.Image)
        Me.Button27.Location = New System.Drawing.Point(645, 34)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(30, 24)
        Me.Button27.TabIndex = 212
        Me.Button27.TabStop = False
        '
        'Frm_BCo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1663, 825)
        Me.Controls.Add(Me.Button27)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.Button26)
        Me.Controls.Add(Me.Button25)
        Me.Controls.Add(Me.Button24)
        Me.Controls.Add(Me.Button23)
        Me.Controls.Add(Me.Button22)
        Me.Controls.Add(Me.Button21)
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
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.CmdManFin)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.CmdMovNonAssociati)
        Me.Controls.Add(Me.CmdPdCCancella)
        Me.Controls.Add(Me.CmdPdcNew)
        Me.Controls.Add(Me.TextBoxPdCNew)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.ComboBox4)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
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
        Me.Name = "Frm_BCo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BCo"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
