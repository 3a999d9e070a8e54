<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMDI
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

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMDI))
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.Logica = New System.Windows.Forms.StatusBarPanel()
        Me.Vuoto = New System.Windows.Forms.StatusBarPanel()
        Me.INS = New System.Windows.Forms.StatusBarPanel()
        Me.Descrizione = New System.Windows.Forms.StatusBarPanel()
        Me.ProgressBar = New System.Windows.Forms.StatusBarPanel()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.ToolBarButton7 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton8 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton9 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton10 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton11 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton12 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton13 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton14 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton15 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem48 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem33 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem56 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem58 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem53 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem54 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem67 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuGesTab = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestGestioneOrdiniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem35 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem59 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem66 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem46 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem74 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem75 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem76 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem23 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem42 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem39 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReportSpeseStraordinarieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportSituazioneCommesseOperativeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VociToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportaDatiDaContabilitàToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem31 = New System.Windows.Forms.ToolStripMenuItem()
        Me.EliminaUnelaborazioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SOLOArchiviazioneSuExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoContiAnaliticaNoCommessaRettificatoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaRigheIncompleteDaPartitariToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoPartiteMAGOConCommessaErrataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoPartiteBloccateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoPartiteAperteDalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoPartiteSenzaPrimanotaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaRigheIncompleteBCORicalcolatoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.GesationeAccontiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElencoClientiSenzaCommessaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.GestioneDatialberghiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem70 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem71 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem72 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem73 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem51 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem63 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem64 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestGraficoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ApprovaOrdiniToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SoggettiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CommesseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DestinatariAvvisiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.GestioneScadenzeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.Logica, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Vuoto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.INS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 595)
        Me.StatusBar1.Margin = New System.Windows.Forms.Padding(2)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.Logica, Me.Vuoto, Me.INS, Me.Descrizione, Me.ProgressBar})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(1329, 15)
        Me.StatusBar1.TabIndex = 11
        Me.StatusBar1.Text = "StatusBar1"
        '
        'Logica
        '
        Me.Logica.MinWidth = 100
        Me.Logica.Name = "Logica"
        Me.Logica.Text = "  © www.tellavan.example"
        Me.Logica.Width = 150
        '
        'Vuoto
        '
        Me.Vuoto.Name = "Vuoto"
        Me.Vuoto.Text = "Rel. ........"
        '
        'INS
        '
        Me.INS.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.INS.MinWidth = 50
        Me.INS.Name = "INS"
        Me.INS.Width = 50
        '
        'Descrizione
        '
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.Width = 300
        '
        'ProgressBar
        '
        Me.ProgressBar.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Width = 203
        '
        'ToolBar1
        '
        Me.ToolBar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton7, Me.ToolBarButton4, Me.ToolBarButton6, Me.ToolBarButton8, Me.ToolBarButton2, Me.ToolBarButton5, Me.ToolBarButton3, Me.ToolBarButton9, Me.ToolBarButton10, Me.ToolBarButton11, Me.ToolBarButton12, Me.ToolBarButton13, Me.ToolBarButton14, Me.ToolBarButton15, Me.ToolBarButton1})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(32, 32)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 24)
        Me.ToolBar1.Margin = New System.Windows.Forms.Padding(2)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(1329, 59)
        Me.ToolBar1.TabIndex = 13
        Me.ToolBar1.Visible = False
        '
        'ToolBarButton7
        '
        Me.ToolBarButton7.Name = "ToolBarButton7"
        Me.ToolBarButton7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.ImageIndex = 12
        Me.ToolBarButton4.Name = "ToolBarButton4"
        Me.ToolBarButton4.Tag = "Cashflow"
        Me.ToolBarButton4.Text = "Cashflow"
        Me.ToolBarButton4.ToolTipText = "Cashflow"
        Me.ToolBarButton4.Visible = False
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.ImageIndex = 17
        Me.ToolBarButton6.Name = "ToolBarButton6"
        Me.ToolBarButton6.Tag = "ChgPassword"
        Me.ToolBarButton6.Text = "Cambia password"
        Me.ToolBarButton6.ToolTipText = "ChgPassword"
        '
        'ToolBarButton8
        '
        Me.ToolBarButton8.Name = "ToolBarButton8"
        Me.ToolBarButton8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.ImageIndex = 18
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Tag = "AggiornaProgramma"
        Me.ToolBarButton2.Text = "Aggiorna"
        Me.ToolBarButton2.ToolTipText = "Aggiorna programma"
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.Name = "ToolBarButton5"
        Me.ToolBarButton5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton5.Visible = False
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Name = "ToolBarButton3"
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton9
        '
        Me.ToolBarButton9.Name = "ToolBarButton9"
        Me.ToolBarButton9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton10
        '
        Me.ToolBarButton10.Name = "ToolBarButton10"
        Me.ToolBarButton10.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton11
        '
        Me.ToolBarButton11.Name = "ToolBarButton11"
        Me.ToolBarButton11.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton12
        '
        Me.ToolBarButton12.Name = "ToolBarButton12"
        Me.ToolBarButton12.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton13
        '
        Me.ToolBarButton13.Name = "ToolBarButton13"
        Me.ToolBarButton13.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton14
        '
        Me.ToolBarButton14.ImageIndex = 15
        Me.ToolBarButton14.Name = "ToolBarButton14"
        Me.ToolBarButton14.Tag = "Cantieri"
        Me.ToolBarButton14.Text = "Cantieri"
        Me.ToolBarButton14.Visible = False
        '
        'ToolBarButton15
        '
        Me.ToolBarButton15.Name = "ToolBarButton15"
        Me.ToolBarButton15.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.ImageIndex = 19
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Tag = "Fine"
        Me.ToolBarButton1.Text = "Fine programma"
        Me.ToolBarButton1.ToolTipText = "Fine"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "Shut Down.bmp")
        Me.ImageList1.Images.SetKeyName(7, "car_market.gif")
        Me.ImageList1.Images.SetKeyName(8, "driver.gif")
        Me.ImageList1.Images.SetKeyName(9, "stop.GIF")
        Me.ImageList1.Images.SetKeyName(10, "Shut Down.ico")
        Me.ImageList1.Images.SetKeyName(11, "sales-report.ico")
        Me.ImageList1.Images.SetKeyName(12, "APPS Warn 2.ico")
        Me.ImageList1.Images.SetKeyName(13, "x.ico")
        Me.ImageList1.Images.SetKeyName(14, "person.ico")
        Me.ImageList1.Images.SetKeyName(15, "Be Generic File.ico")
        Me.ImageList1.Images.SetKeyName(16, "BeIDE.ico")
        Me.ImageList1.Images.SetKeyName(17, "key-3-24.png")
        Me.ImageList1.Images.SetKeyName(18, "settings-5-24 (1).png")
        Me.ImageList1.Images.SetKeyName(19, "x-mark-3-24.png")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Location = New System.Drawing.Point(599, 35)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Label1"
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(1013, 35)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Label2"
        Me.Label2.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ProgressBar1.Location = New System.Drawing.Point(602, 54)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(2)
        Me.ProgressBar1.Maximum = 1000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(475, 18)
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 21
        Me.ProgressBar1.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 60000
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.LightGray
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Location = New System.Drawing.Point(1137, 54)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 23)
        Me.Button1.TabIndex = 23
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.RoyalBlue
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(641, 598)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(213, 12)
        Me.Label3.TabIndex = 26
        Me.Label3.Visible = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.LightGray
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Location = New System.Drawing.Point(1249, 54)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 23)
        Me.Button2.TabIndex = 28
        Me.Button2.TabStop = False
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = False
        Me.Button2.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem19, Me.ToolStripMenuItem3, Me.MenuItem70, Me.MenuItem50, Me.ToolStripMenuItem10, Me.MenuItem11})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1329, 24)
        Me.MenuStrip1.TabIndex = 30
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuItem1
        '
        Me.MenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem13, Me.MenuItem3, Me.MenuItem14, Me.MenuItem53, Me.MenuItem54, Me.MenuItem4, Me.MenuItem67, Me.MenuGesTab, Me.TestGestioneOrdiniToolStripMenuItem})
        Me.MenuItem1.Name = "MenuItem1"
        Me.MenuItem1.Size = New System.Drawing.Size(37, 20)
        Me.MenuItem1.Text = "File"
        '
        'MenuItem13
        '
        Me.MenuItem13.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem16, Me.MenuItem5, Me.MenuItem48, Me.MenuItem33, Me.MenuItem56, Me.MenuItem58})
        Me.MenuItem13.Name = "MenuItem13"
        Me.MenuItem13.Size = New System.Drawing.Size(224, 22)
        Me.MenuItem13.Text = "Tabelle di base"
        '
        'MenuItem16
        '
        Me.MenuItem16.Image = CType(resources.GetObject("MenuItem16.Image"), System.Drawing.Image)
        Me.MenuItem16.Name = "MenuItem16"
        Me.MenuItem16.Size = New System.Drawing.Size(201, 22)
        Me.MenuItem16.Text = "&Utenti"
        '
        'MenuItem5
        '
        Me.MenuItem5.Name = "MenuItem5"
        Me.MenuItem5.Size = New System.Drawing.Size(198, 6)
        '
        'MenuItem48
        '
        Me.MenuItem48.Name = "MenuItem48"
        Me.MenuItem48.Size = New System.Drawing.Size(201, 22)
        Me.MenuItem48.Text = "Gestione fidi"
        '
        'MenuItem33
        '
        Me.MenuItem33.Name = "MenuItem33"
        Me.MenuItem33.Size = New System.Drawing.Size(201, 22)
        Me.MenuItem33.Text = "Correggi parametri"
        '
        'MenuItem56
        '
        Me.MenuItem56.Name = "MenuItem56"
        Me.MenuItem56.Size = New System.Drawing.Size(201, 22)
        Me.MenuItem56.Text = "Tipi contratto"
        '
        'MenuItem58
        '
        Me.MenuItem58.Name = "MenuItem58"
        Me.MenuItem58.Size = New System.Drawing.Size(201, 22)
        Me.MenuItem58.Text = "Uffici gestione scadenze"
        '
        'MenuItem3
        '
        Me.MenuItem3.Name = "MenuItem3"
        Me.MenuItem3.Size = New System.Drawing.Size(221, 6)
        '
        'MenuItem14
        '
        Me.MenuItem14.Image = CType(resources.GetObject("MenuItem14.Image"), System.Drawing.Image)
        Me.MenuItem14.Name = "MenuItem14"
        Me.MenuItem14.Size = New System.Drawing.Size(224, 22)
        Me.MenuItem14.Text = "Cambia password"
        '
        'MenuItem53
        '
        Me.MenuItem53.Image = CType(resources.GetObject("MenuItem53.Image"), System.Drawing.Image)
        Me.MenuItem53.Name = "MenuItem53"
        Me.MenuItem53.Size = New System.Drawing.Size(224, 22)
        Me.MenuItem53.Text = "Aggiornamento programma"
        '
        'MenuItem54
        '
        Me.MenuItem54.Name = "MenuItem54"
        Me.MenuItem54.Size = New System.Drawing.Size(224, 22)
        Me.MenuItem54.Text = "Aggiorna FTP"
        '
        'MenuItem4
        '
        Me.MenuItem4.Image = CType(resources.GetObject("MenuItem4.Image"), System.Drawing.Image)
        Me.MenuItem4.Name = "MenuItem4"
        Me.MenuItem4.Size = New System.Drawing.Size(224, 22)
        Me.MenuItem4.Text = "&Fine"
        '
        'MenuItem67
        '
        Me.MenuItem67.Name = "MenuItem67"
        Me.MenuItem67.Size = New System.Drawing.Size(221, 6)
        '
        'MenuGesTab
        '
        Me.MenuGesTab.Name = "MenuGesTab"
        Me.MenuGesTab.Size = New System.Drawing.Size(224, 22)
        Me.MenuGesTab.Text = "Gestione diretta delle tabelle"
        '
        'TestGestioneOrdiniToolStripMenuItem
        '
        Me.TestGestioneOrdiniToolStripMenuItem.Image = CType(resources.GetObject("TestGestioneOrdiniToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TestGestioneOrdiniToolStripMenuItem.Name = "TestGestioneOrdiniToolStripMenuItem"
        Me.TestGestioneOrdiniToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.TestGestioneOrdiniToolStripMenuItem.Text = "Approvazione ordini"
        '
        'MenuItem2
        '
        Me.MenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem35, Me.MenuItem59, Me.MenuItem66, Me.ToolStripMenuItem2, Me.MenuItem46, Me.MenuItem74, Me.MenuItem75, Me.MenuItem76})
        Me.MenuItem2.Name = "MenuItem2"
        Me.MenuItem2.Size = New System.Drawing.Size(93, 20)
        Me.MenuItem2.Text = "Import/Export"
        '
        'MenuItem35
        '
        Me.MenuItem35.Name = "MenuItem35"
        Me.MenuItem35.Size = New System.Drawing.Size(308, 22)
        Me.MenuItem35.Text = "Importa tabella commesse"
        '
        'MenuItem59
        '
        Me.MenuItem59.Name = "MenuItem59"
        Me.MenuItem59.Size = New System.Drawing.Size(305, 6)
        '
        'MenuItem66
        '
        Me.MenuItem66.Name = "MenuItem66"
        Me.MenuItem66.Size = New System.Drawing.Size(308, 22)
        Me.MenuItem66.Text = "Mandati di pagamento"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(308, 22)
        Me.ToolStripMenuItem2.Text = "Gestione pagamenti extra (cantieri)"
        '
        'MenuItem46
        '
        Me.MenuItem46.Name = "MenuItem46"
        Me.MenuItem46.Size = New System.Drawing.Size(308, 22)
        Me.MenuItem46.Text = "Richieste emissione fatture"
        '
        'MenuItem74
        '
        Me.MenuItem74.Name = "MenuItem74"
        Me.MenuItem74.Size = New System.Drawing.Size(305, 6)
        '
        'MenuItem75
        '
        Me.MenuItem75.Name = "MenuItem75"
        Me.MenuItem75.Size = New System.Drawing.Size(308, 22)
        Me.MenuItem75.Text = "Importa conti stato patrimoniale"
        '
        'MenuItem76
        '
        Me.MenuItem76.Name = "MenuItem76"
        Me.MenuItem76.Size = New System.Drawing.Size(308, 22)
        Me.MenuItem76.Text = "Gestione/riclassifica conti stato patrimoniale"
        '
        'MenuItem19
        '
        Me.MenuItem19.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.MenuItem23, Me.MenuItem42, Me.MenuItem39, Me.ReportSpeseStraordinarieToolStripMenuItem, Me.ReportSituazioneCommesseOperativeToolStripMenuItem, Me.ToolStripSeparator5, Me.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem, Me.VociToolStripMenuItem})
        Me.MenuItem19.Name = "MenuItem19"
        Me.MenuItem19.Size = New System.Drawing.Size(92, 20)
        Me.MenuItem19.Text = "Interrogazioni"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(367, 22)
        Me.ToolStripMenuItem1.Text = "BCo storico"
        '
        'MenuItem23
        '
        Me.MenuItem23.Name = "MenuItem23"
        Me.MenuItem23.Size = New System.Drawing.Size(364, 6)
        '
        'MenuItem42
        '
        Me.MenuItem42.Name = "MenuItem42"
        Me.MenuItem42.Size = New System.Drawing.Size(367, 22)
        Me.MenuItem42.Text = "Lista partite acconti da assegnare MF"
        '
        'MenuItem39
        '
        Me.MenuItem39.Name = "MenuItem39"
        Me.MenuItem39.Size = New System.Drawing.Size(364, 6)
        '
        'ReportSpeseStraordinarieToolStripMenuItem
        '
        Me.ReportSpeseStraordinarieToolStripMenuItem.Name = "ReportSpeseStraordinarieToolStripMenuItem"
        Me.ReportSpeseStraordinarieToolStripMenuItem.Size = New System.Drawing.Size(367, 22)
        Me.ReportSpeseStraordinarieToolStripMenuItem.Text = "Report spese straordinarie"
        '
        'ReportSituazioneCommesseOperativeToolStripMenuItem
        '
        Me.ReportSituazioneCommesseOperativeToolStripMenuItem.Name = "ReportSituazioneCommesseOperativeToolStripMenuItem"
        Me.ReportSituazioneCommesseOperativeToolStripMenuItem.Size = New System.Drawing.Size(367, 22)
        Me.ReportSituazioneCommesseOperativeToolStripMenuItem.Text = "Report situazione commesse a reddito"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(364, 6)
        '
        'ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem
        '
        Me.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem.Name = "ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem"
        Me.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem.Size = New System.Drawing.Size(367, 22)
        Me.ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem.Text = "DocuWare - Elenco fatture senza riferimenti pagamento"
        '
        'VociToolStripMenuItem
        '
        Me.VociToolStripMenuItem.Name = "VociToolStripMenuItem"
        Me.VociToolStripMenuItem.Size = New System.Drawing.Size(367, 22)
        Me.VociToolStripMenuItem.Text = "Voci"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.ToolStripSeparator3, Me.ImportaDatiDaContabilitàToolStripMenuItem, Me.ToolStripSeparator4, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.MenuItem31, Me.EliminaUnelaborazioneToolStripMenuItem, Me.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem, Me.SOLOArchiviazioneSuExcelToolStripMenuItem, Me.ToolStripSeparator1, Me.ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem, Me.ElencoContiAnaliticaNoCommessaRettificatoToolStripMenuItem, Me.ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem, Me.ListaRigheIncompleteDaPartitariToolStripMenuItem, Me.ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem, Me.ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem, Me.ElencoPartiteMAGOConCommessaErrataToolStripMenuItem, Me.ElencoPartiteBloccateToolStripMenuItem, Me.ElencoPartiteAperteDalToolStripMenuItem, Me.ElencoPartiteSenzaPrimanotaToolStripMenuItem, Me.ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem, Me.ListaRigheIncompleteBCORicalcolatoToolStripMenuItem, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripSeparator2, Me.GesationeAccontiToolStripMenuItem, Me.GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem, Me.ToolStripSeparator6, Me.ToolStripMenuItem9, Me.ElencoClientiSenzaCommessaToolStripMenuItem, Me.ToolStripSeparator7, Me.GestioneDatialberghiToolStripMenuItem})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(68, 20)
        Me.ToolStripMenuItem3.Text = "Cashflow"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Image = CType(resources.GetObject("ToolStripMenuItem4.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(473, 22)
        Me.ToolStripMenuItem4.Text = "CashFlow"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(470, 6)
        '
        'ImportaDatiDaContabilitàToolStripMenuItem
        '
        Me.ImportaDatiDaContabilitàToolStripMenuItem.Image = CType(resources.GetObject("ImportaDatiDaContabilitàToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ImportaDatiDaContabilitàToolStripMenuItem.Name = "ImportaDatiDaContabilitàToolStripMenuItem"
        Me.ImportaDatiDaContabilitàToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ImportaDatiDaContabilitàToolStripMenuItem.Text = "Importa dati da contabilità"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(470, 6)
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(473, 22)
        Me.ToolStripMenuItem7.Text = "Associazione conto/Gruppo"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(473, 22)
        Me.ToolStripMenuItem8.Text = "Gestione fidi"
        '
        'MenuItem31
        '
        Me.MenuItem31.Name = "MenuItem31"
        Me.MenuItem31.Size = New System.Drawing.Size(473, 22)
        Me.MenuItem31.Text = "Crea budget anno successivo (da BCO ricalcolato)"
        '
        'EliminaUnelaborazioneToolStripMenuItem
        '
        Me.EliminaUnelaborazioneToolStripMenuItem.Name = "EliminaUnelaborazioneToolStripMenuItem"
        Me.EliminaUnelaborazioneToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.EliminaUnelaborazioneToolStripMenuItem.Text = "Elimina un'elaborazione"
        '
        'ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem
        '
        Me.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem.Name = "ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem"
        Me.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem.Text = "Archiviazione storica dei dati CASHFLOW e creazione file Excel con i dettagli"
        '
        'SOLOArchiviazioneSuExcelToolStripMenuItem
        '
        Me.SOLOArchiviazioneSuExcelToolStripMenuItem.Name = "SOLOArchiviazioneSuExcelToolStripMenuItem"
        Me.SOLOArchiviazioneSuExcelToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.SOLOArchiviazioneSuExcelToolStripMenuItem.Text = "SOLO archiviazione su Excel"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(470, 6)
        '
        'ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem
        '
        Me.ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem.Image = CType(resources.GetObject("ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem.Name = "ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem"
        Me.ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem.Text = "Elenco scritture primanota da riclassificare (MAGO)"
        '
        'ElencoContiAnaliticaNoCommessaRettificatoToolStripMenuItem
        '
        Me.ElencoContiAnaliticaNoCommessaRettificatoToolStripMenuItem.Name = "ElencoContiAnaliticaNoCommessaRettificatoToolStripMenuItem"
        Me.ElencoContiAnaliticaNoCommessaRettificatoToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ElencoContiAnaliticaNoCommessaRettificatoToolStripMenuItem.Text = "Elenco conti analitica no commessa (Rettificato)"
        '
        'ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem
        '
        Me.ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem.Name = "ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem"
        Me.ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem.Text = "Lista clienti senza Gruppo/Commessa scritture primanota"
        '
        'ListaRigheIncompleteDaPartitariToolStripMenuItem
        '
        Me.ListaRigheIncompleteDaPartitariToolStripMenuItem.Name = "ListaRigheIncompleteDaPartitariToolStripMenuItem"
        Me.ListaRigheIncompleteDaPartitariToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ListaRigheIncompleteDaPartitariToolStripMenuItem.Text = "Lista righe incomplete da partitari"
        '
        'ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem
        '
        Me.ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem.Name = "ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem"
        Me.ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem.Text = "Lista partite incomplete (Gruppo e/o commessa)"
        '
        'ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem
        '
        Me.ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem.Name = "ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem"
        Me.ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem.Text = "Elenco scritture prima nota MAGO con commessa errata"
        '
        'ElencoPartiteMAGOConCommessaErrataToolStripMenuItem
        '
        Me.ElencoPartiteMAGOConCommessaErrataToolStripMenuItem.Name = "ElencoPartiteMAGOConCommessaErrataToolStripMenuItem"
        Me.ElencoPartiteMAGOConCommessaErrataToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ElencoPartiteMAGOConCommessaErrataToolStripMenuItem.Text = "Elenco partite MAGO con commessa errata"
        '
        'ElencoPartiteBloccateToolStripMenuItem
        '
        Me.ElencoPartiteBloccateToolStripMenuItem.Name = "ElencoPartiteBloccateToolStripMenuItem"
        Me.ElencoPartiteBloccateToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ElencoPartiteBloccateToolStripMenuItem.Text = "Elenco partite bloccate"
        '
        'ElencoPartiteAperteDalToolStripMenuItem
        '
        Me.ElencoPartiteAperteDalToolStripMenuItem.Name = "ElencoPartiteAperteDalToolStripMenuItem"
        Me.ElencoPartiteAperteDalToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ElencoPartiteAperteDalToolStripMenuItem.Text = "Elenco partite aperte dal ........"
        '
        'ElencoPartiteSenzaPrimanotaToolStripMenuItem
        '
        Me.ElencoPartiteSenzaPrimanotaToolStripMenuItem.Name = "ElencoPartiteSenzaPrimanotaToolStripMenuItem"
        Me.ElencoPartiteSenzaPrimanotaToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ElencoPartiteSenzaPrimanotaToolStripMenuItem.Text = "Elenco partite senza primanota"
        '
        'ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem
        '
        Me.ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem.Name = "ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem"
        Me.ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem.Text = "Elenco righe BCO prive di Gruppo o Commessa"
        '
        'ListaRigheIncompleteBCORicalcolatoToolStripMenuItem
        '
        Me.ListaRigheIncompleteBCORicalcolatoToolStripMenuItem.Name = "ListaRigheIncompleteBCORicalcolatoToolStripMenuItem"
        Me.ListaRigheIncompleteBCORicalcolatoToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ListaRigheIncompleteBCORicalcolatoToolStripMenuItem.Text = "Lista righe incomplete BCO ricalcolato"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(473, 22)
        Me.ToolStripMenuItem5.Text = "Visualizza tabella BCO Rettificato"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(473, 22)
        Me.ToolStripMenuItem6.Text = "Interrogazione conteggi per IVA"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(470, 6)
        '
        'GesationeAccontiToolStripMenuItem
        '
        Me.GesationeAccontiToolStripMenuItem.Name = "GesationeAccontiToolStripMenuItem"
        Me.GesationeAccontiToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.GesationeAccontiToolStripMenuItem.Text = "Gestione Acconti"
        '
        'GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem
        '
        Me.GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem.Name = "GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem"
        Me.GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem.Text = "Gestione registrazioni previsionali di fine mese"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(470, 6)
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(473, 22)
        Me.ToolStripMenuItem9.Text = "Elenco CLI/FOR senza categoria"
        '
        'ElencoClientiSenzaCommessaToolStripMenuItem
        '
        Me.ElencoClientiSenzaCommessaToolStripMenuItem.Name = "ElencoClientiSenzaCommessaToolStripMenuItem"
        Me.ElencoClientiSenzaCommessaToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.ElencoClientiSenzaCommessaToolStripMenuItem.Text = "Elenco clienti senza commessa"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(470, 6)
        '
        'GestioneDatialberghiToolStripMenuItem
        '
        Me.GestioneDatialberghiToolStripMenuItem.Name = "GestioneDatialberghiToolStripMenuItem"
        Me.GestioneDatialberghiToolStripMenuItem.Size = New System.Drawing.Size(473, 22)
        Me.GestioneDatialberghiToolStripMenuItem.Text = "Gestione dati ""alberghi"""
        '
        'MenuItem70
        '
        Me.MenuItem70.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem71, Me.MenuItem72, Me.MenuItem73})
        Me.MenuItem70.Name = "MenuItem70"
        Me.MenuItem70.Size = New System.Drawing.Size(134, 20)
        Me.MenuItem70.Text = "Sardinia E-Commerce"
        '
        'MenuItem71
        '
        Me.MenuItem71.Name = "MenuItem71"
        Me.MenuItem71.Size = New System.Drawing.Size(248, 22)
        Me.MenuItem71.Text = "Controllo chiusura partite"
        '
        'MenuItem72
        '
        Me.MenuItem72.Name = "MenuItem72"
        Me.MenuItem72.Size = New System.Drawing.Size(245, 6)
        '
        'MenuItem73
        '
        Me.MenuItem73.Name = "MenuItem73"
        Me.MenuItem73.Size = New System.Drawing.Size(248, 22)
        Me.MenuItem73.Text = "Importazione anagrafica fornitori"
        '
        'MenuItem50
        '
        Me.MenuItem50.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem51, Me.MenuItem63, Me.MenuItem64, Me.TestToolStripMenuItem, Me.TestGraficoToolStripMenuItem, Me.ApprovaOrdiniToolStripMenuItem})
        Me.MenuItem50.Name = "MenuItem50"
        Me.MenuItem50.Size = New System.Drawing.Size(60, 20)
        Me.MenuItem50.Text = "Cantieri"
        '
        'MenuItem51
        '
        Me.MenuItem51.Image = CType(resources.GetObject("MenuItem51.Image"), System.Drawing.Image)
        Me.MenuItem51.Name = "MenuItem51"
        Me.MenuItem51.Size = New System.Drawing.Size(162, 22)
        Me.MenuItem51.Text = "Reports"
        '
        'MenuItem63
        '
        Me.MenuItem63.Name = "MenuItem63"
        Me.MenuItem63.Size = New System.Drawing.Size(159, 6)
        Me.MenuItem63.Visible = False
        '
        'MenuItem64
        '
        Me.MenuItem64.Name = "MenuItem64"
        Me.MenuItem64.Size = New System.Drawing.Size(162, 22)
        Me.MenuItem64.Text = "Gestione anticipi"
        Me.MenuItem64.Visible = False
        '
        'TestToolStripMenuItem
        '
        Me.TestToolStripMenuItem.Name = "TestToolStripMenuItem"
        Me.TestToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.TestToolStripMenuItem.Text = "Test"
        '
        'TestGraficoToolStripMenuItem
        '
        Me.TestGraficoToolStripMenuItem.Name = "TestGraficoToolStripMenuItem"
        Me.TestGraficoToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.TestGraficoToolStripMenuItem.Text = "Test grafico"
        '
        'ApprovaOrdiniToolStripMenuItem
        '
        Me.ApprovaOrdiniToolStripMenuItem.Name = "ApprovaOrdiniToolStripMenuItem"
        Me.ApprovaOrdiniToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.ApprovaOrdiniToolStripMenuItem.Text = "Approva ordini"
        Me.ApprovaOrdiniToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem11, Me.SoggettiToolStripMenuItem, Me.CommesseToolStripMenuItem, Me.DestinatariAvvisiToolStripMenuItem, Me.ToolStripMenuItem12, Me.ToolStripSeparator8, Me.GestioneScadenzeToolStripMenuItem})
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(38, 20)
        Me.ToolStripMenuItem10.Text = "Atti"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Image = CType(resources.GetObject("ToolStripMenuItem11.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItem11.Text = "Tipi Atto"
        '
        'SoggettiToolStripMenuItem
        '
        Me.SoggettiToolStripMenuItem.Image = CType(resources.GetObject("SoggettiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SoggettiToolStripMenuItem.Name = "SoggettiToolStripMenuItem"
        Me.SoggettiToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.SoggettiToolStripMenuItem.Text = "Soggetti"
        '
        'CommesseToolStripMenuItem
        '
        Me.CommesseToolStripMenuItem.Image = CType(resources.GetObject("CommesseToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CommesseToolStripMenuItem.Name = "CommesseToolStripMenuItem"
        Me.CommesseToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.CommesseToolStripMenuItem.Text = "Commesse"
        '
        'DestinatariAvvisiToolStripMenuItem
        '
        Me.DestinatariAvvisiToolStripMenuItem.Image = CType(resources.GetObject("DestinatariAvvisiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DestinatariAvvisiToolStripMenuItem.Name = "DestinatariAvvisiToolStripMenuItem"
        Me.DestinatariAvvisiToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.DestinatariAvvisiToolStripMenuItem.Text = "Destinatari avvisi"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Image = CType(resources.GetObject("ToolStripMenuItem12.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItem12.Text = "Gestione modelli"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(177, 6)
        '
        'GestioneScadenzeToolStripMenuItem
        '
        Me.GestioneScadenzeToolStripMenuItem.Image = CType(resources.GetObject("GestioneScadenzeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GestioneScadenzeToolStripMenuItem.Name = "GestioneScadenzeToolStripMenuItem"
        Me.GestioneScadenzeToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.GestioneScadenzeToolStripMenuItem.Text = "Gestione scadenze"
        '
        'MenuItem11
        '
        Me.MenuItem11.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem12})
        Me.MenuItem11.Name = "MenuItem11"
        Me.MenuItem11.Size = New System.Drawing.Size(24, 20)
        Me.MenuItem11.Text = "?"
        '
        'MenuItem12
        '
        Me.MenuItem12.Name = "MenuItem12"
        Me.MenuItem12.Size = New System.Drawing.Size(107, 22)
        Me.MenuItem12.Text = "About"
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(5, 503)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(93, 87)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 32
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'FrmMDI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        ' Off: under Mono an AutoSize MDI container shrinks to its controls, even maximized.
        Me.AutoSize = False
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(1329, 610)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "FrmMDI"
        Me.Text = "Diesis - DorbeVan Gestionale Operativo"
        Me.TransparencyKey = System.Drawing.Color.Transparent
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.Logica, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Vuoto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.INS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Descrizione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
