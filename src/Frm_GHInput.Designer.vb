<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_GHInput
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

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_GHInput))
      Me.ComboBox1 = New System.Windows.Forms.ComboBox()
      Me.Label1 = New System.Windows.Forms.Label()
      Me.ComboBox2 = New System.Windows.Forms.ComboBox()
      Me.Label2 = New System.Windows.Forms.Label()
      Me.Grd1 = New BaiqiSoft.GridControl.MstGrid()
      Me.ComboBox3 = New System.Windows.Forms.ComboBox()
      Me.Label3 = New System.Windows.Forms.Label()
      Me.CmdRinuncia = New System.Windows.Forms.Button()
      Me.CmdRegistra = New System.Windows.Forms.Button()
      Me.GroupBox1 = New System.Windows.Forms.GroupBox()
      Me.Button1 = New System.Windows.Forms.Button()
      Me.CmdNuovo = New System.Windows.Forms.Button()
      Me.GroupBox1.SuspendLayout()
      Me.SuspendLayout()
      '
      'ComboBox1
      '
      Me.ComboBox1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
      Me.ComboBox1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
      Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.ComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.ComboBox1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ComboBox1.FormattingEnabled = True
      Me.ComboBox1.Location = New System.Drawing.Point(82, 6)
      Me.ComboBox1.Name = "ComboBox1"
      Me.ComboBox1.Size = New System.Drawing.Size(234, 22)
      Me.ComboBox1.Sorted = True
      Me.ComboBox1.TabIndex = 38
      '
      'Label1
      '
      Me.Label1.AutoSize = True
      Me.Label1.Location = New System.Drawing.Point(12, 9)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(93, 13)
      Me.Label1.TabIndex = 39
      Me.Label1.Text = "Azienda ..............."
      '
      'ComboBox2
      '
      Me.ComboBox2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
      Me.ComboBox2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
      Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.ComboBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.ComboBox2.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ComboBox2.FormattingEnabled = True
      Me.ComboBox2.Location = New System.Drawing.Point(82, 34)
      Me.ComboBox2.Name = "ComboBox2"
      Me.ComboBox2.Size = New System.Drawing.Size(417, 22)
      Me.ComboBox2.Sorted = True
      Me.ComboBox2.TabIndex = 40
      '
      'Label2
      '
      Me.Label2.AutoSize = True
      Me.Label2.Location = New System.Drawing.Point(12, 37)
      Me.Label2.Name = "Label2"
      Me.Label2.Size = New System.Drawing.Size(98, 13)
      Me.Label2.TabIndex = 41
      Me.Label2.Text = "Conto ...................."
      '
      'Grd1
      '
      Me.Grd1.AutoRedraw = True
      Me.Grd1.ColCount = 5
      Me.Grd1.CurrentColIndex = 2
      Me.Grd1.CurrentRowIndex = 1
      Me.Grd1.DecimalSeparator = BaiqiSoft.GridControl.DecimalSeparator.Point
      Me.Grd1.EditSelectedText = Nothing
      Me.Grd1.EditSelectionLength = 0
      Me.Grd1.EditSelectionStart = 0
      Me.Grd1.EditText = Nothing
      Me.Grd1.FixedCols = 2
      Me.Grd1.FocusRect = BaiqiSoft.GridControl.FocusRectMode.None
      Me.Grd1.FormatProvider = New System.Globalization.CultureInfo("it-IT")
      Me.Grd1.HighlightHeaders = False
      Me.Grd1.LanguageConfig = Nothing
      Me.Grd1.LeftCol = 2
      Me.Grd1.LicenseKey = "U267H86760U5893V8R70"
      Me.Grd1.Location = New System.Drawing.Point(15, 19)
      Me.Grd1.Name = "Grd1"
      Me.Grd1.RowCount = 25
      Me.Grd1.Size = New System.Drawing.Size(354, 547)
      Me.Grd1.TabIndex = 42
      Me.Grd1.ThemeCustomColorFrom = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(251, Byte), Integer))
      Me.Grd1.ThemeCustomColorTo = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(221, Byte), Integer))
      Me.Grd1.TopRow = 1
      '
      'ComboBox3
      '
      Me.ComboBox3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
      Me.ComboBox3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
      Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      Me.ComboBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.ComboBox3.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ComboBox3.FormattingEnabled = True
      Me.ComboBox3.Location = New System.Drawing.Point(423, 6)
      Me.ComboBox3.Name = "ComboBox3"
      Me.ComboBox3.Size = New System.Drawing.Size(76, 22)
      Me.ComboBox3.Sorted = True
      Me.ComboBox3.TabIndex = 43
      '
      'Label3
      '
      Me.Label3.AutoSize = True
      Me.Label3.Location = New System.Drawing.Point(359, 9)
      Me.Label3.Name = "Label3"
      Me.Label3.Size = New System.Drawing.Size(80, 13)
      Me.Label3.TabIndex = 44
      Me.Label3.Text = "Anno ..............."
      '
      'CmdRinuncia
      '
      Me.CmdRinuncia.FlatStyle = System.Windows.Forms.FlatStyle.Flat
      Me.CmdRinuncia.Image = CType(resources.GetObject("CmdRinuncia.Image"), System.Drawing.Image)
      Me.CmdRinuncia.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.CmdRinuncia.Location = New System.Drawing.Point(405, 19)
      Me.CmdRinuncia.Name = "CmdRinuncia"
      Me.CmdRinuncia.Size = New System.Drawing.Size(79, 41)
      Me.CmdRinuncia.TabIndex = 45
      Me.CmdRinuncia.Text = "Rin&uncia"
      Me.CmdRinuncia.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'CmdRegistra
      '
      Me.CmdRegistra.FlatStyle = System.Windows.Forms.FlatStyle.Flat
      Me.CmdRegistra.Image = CType(resources.GetObject("CmdRegistra.Image"), System.Drawing.Image)
      Me.CmdRegistra.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.CmdRegistra.Location = New System.Drawing.Point(405, 503)
      Me.CmdRegistra.Name = "CmdRegistra"
      Me.CmdRegistra.Size = New System.Drawing.Size(78, 41)
      Me.CmdRegistra.TabIndex = 47
      Me.CmdRegistra.Text = "&Registra"
      Me.CmdRegistra.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'GroupBox1
      '
      Me.GroupBox1.Controls.Add(Me.CmdRegistra)
      Me.GroupBox1.Controls.Add(Me.CmdRinuncia)
      Me.GroupBox1.Controls.Add(Me.Grd1)
      Me.GroupBox1.Enabled = False
      Me.GroupBox1.Location = New System.Drawing.Point(15, 118)
      Me.GroupBox1.Name = "GroupBox1"
      Me.GroupBox1.Size = New System.Drawing.Size(501, 550)
      Me.GroupBox1.TabIndex = 48
      Me.GroupBox1.TabStop = False
      '
      'Button1
      '
      Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
      Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
      Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.Button1.Location = New System.Drawing.Point(421, 73)
      Me.Button1.Name = "Button1"
      Me.Button1.Size = New System.Drawing.Size(78, 39)
      Me.Button1.TabIndex = 49
      Me.Button1.Text = "Fine" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
      Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
      '
      'CmdNuovo
      '
      Me.CmdNuovo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
      Me.CmdNuovo.Image = CType(resources.GetObject("CmdNuovo.Image"), System.Drawing.Image)
      Me.CmdNuovo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.CmdNuovo.Location = New System.Drawing.Point(15, 73)
      Me.CmdNuovo.Name = "CmdNuovo"
      Me.CmdNuovo.Size = New System.Drawing.Size(111, 39)
      Me.CmdNuovo.TabIndex = 50
      Me.CmdNuovo.Text = "Modifica i dati"
      Me.CmdNuovo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
      '
      'Frm_GHInput
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(531, 714)
      Me.Controls.Add(Me.CmdNuovo)
      Me.Controls.Add(Me.Button1)
      Me.Controls.Add(Me.GroupBox1)
      Me.Controls.Add(Me.ComboBox3)
      Me.Controls.Add(Me.Label3)
      Me.Controls.Add(Me.ComboBox2)
      Me.Controls.Add(Me.Label2)
      Me.Controls.Add(Me.ComboBox1)
      Me.Controls.Add(Me.Label1)
      Me.Name = "Frm_GHInput"
      Me.Text = "Input dati Grand Hotel"
      Me.GroupBox1.ResumeLayout(False)
      Me.ResumeLayout(False)
      Me.PerformLayout()

  End Sub

    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Grd1 As BaiqiSoft.GridControl.MstGrid
    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents CmdRinuncia As Button
    Friend WithEvents CmdRegistra As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Button1 As Button
    Friend WithEvents CmdNuovo As Button
End Class
