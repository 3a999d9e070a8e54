Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting



Imports System.Drawing
Imports System.Drawing.Imaging
Imports ADODB


Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf


Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

    Dim RS As New ADODB.Recordset
    ''' <summary>
    ''' An upper bound of 30 gives 31 slots, indices 0 to 30.
    ''' </summary>
    Private ReadOnly TotOrdine(30) As Double
    ''' <summary>
    ''' Same 31 slots as TotOrdine; ReadOnly fixes only the array reference, so its elements can
    ''' still be written.
    ''' </summary>
    Private ReadOnly TotFornitore(30) As Double
    Private ReadOnly TotCommessa(30) As Double
    Dim Iniz As Boolean = True
    Private ReadOnly currentLine As Integer = 2
    Private ReadOnly TmpString As String = ""
    Dim i As Integer = 0
    Dim Y1 As Single = 0
    Dim Y2 As Single = 0
    Dim YTesta As Single = 0
    ''' <summary>
    ''' 51 entries, indices 0 to 50.
    ''' </summary>
    Private ReadOnly LCol(50) As Integer
    Dim OldCommessa As String = "9999999999"
    ''' <summary>
    ''' Opaque gray 240,240,240, lighter than Color.LightGray.
    ''' </summary>
    Dim LightGrayBrush As SolidBrush = New SolidBrush(Color.FromArgb(240, 240, 240))
    Dim NumeroTest As Integer = -1
    Dim AvvioStampa As Boolean = True

    ''' <summary>
    ''' WithEvents lets methods declared with Handles _PDoc.&lt;event&gt; receive this document's
    ''' events, but the field starts as Nothing, so they fire only after an instance is assigned
    ''' here.
    ''' </summary>
    Private WithEvents _PDoc As Printing.PrintDocument

    Private _currentPage As Integer = 0
    ''' <summary>
    ''' Brushes.Black and Brushes.Red are shared system brushes owned by the framework, so they must
    ''' not be disposed through these fields.
    ''' </summary>
    Private _defaultBrush As Brush = Brushes.Black
    Private _defaultBrushRed As Brush = Brushes.Red
    ''' <summary>
    ''' The 0.25 width is measured in the page units of whichever Graphics the pen draws on. This
    ''' pen, unlike the brushes above, is created by the form.
    ''' </summary>
    Private _defaultPen As Pen = New Pen(Brushes.Black, 0.25F)

    ''' <summary>
    ''' InitializeComponent creates and places every control, so any code that touches Combo1,
    ''' Label1 or the other controls must run after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintForm))
        Me.Combo2 = New System.Windows.Forms.ComboBox()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.PicBarCode = New System.Windows.Forms.PictureBox()
        Me.PicQRCode = New System.Windows.Forms.PictureBox()
        Me.PictureBox12 = New System.Windows.Forms.PictureBox()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.CmdInviaMail = New System.Windows.Forms.Button()
        Me.PictureBox13 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBarCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicQRCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Combo2
        '
        Me.Combo2.Location = New System.Drawing.Point(299, 24)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.Size = New System.Drawing.Size(263, 21)
        Me.Combo2.TabIndex = 38
        Me.Combo2.Text = "ComboBox2"
        '
        'Combo1
        '
        Me.Combo1.Location = New System.Drawing.Point(222, 24)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.Size = New System.Drawing.Size(71, 21)
        Me.Combo1.TabIndex = 37
        Me.Combo1.Text = "100%"
        '
        'Button4
        '
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Location = New System.Drawing.Point(50, 20)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(120, 23)
        Me.Button4.TabIndex = 32
        Me.Button4.Text = "  Vai a pagina......"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(4, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 16)
        Me.Label1.TabIndex = 29
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'Button11
        '
        Me.Button11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
        Me.Button11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button11.Location = New System.Drawing.Point(662, 5)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(88, 41)
        Me.Button11.TabIndex = 47
        Me.Button11.Text = "&PDF     "
        Me.Button11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = My.Resources.Cattura
        Me.PictureBox5.Location = New System.Drawing.Point(344, 205)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(89, 83)
        Me.PictureBox5.TabIndex = 46
        Me.PictureBox5.TabStop = False
        Me.PictureBox5.Visible = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(475, 99)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(255, 138)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 45
        Me.PictureBox4.TabStop = False
        Me.PictureBox4.Visible = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(35, 194)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(107, 58)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 44
        Me.PictureBox3.TabStop = False
        Me.PictureBox3.Visible = False
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.Location = New System.Drawing.Point(1253, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 41)
        Me.Button1.TabIndex = 43
        Me.Button1.Text = "&Stampa PDF"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.Visible = False
        '
        'Button10
        '
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
        Me.Button10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button10.Location = New System.Drawing.Point(568, 4)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(88, 41)
        Me.Button10.TabIndex = 42
        Me.Button10.Text = "&Stampa  "
        Me.Button10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button9
        '
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.Location = New System.Drawing.Point(35, 145)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(161, 18)
        Me.Button9.TabIndex = 41
        Me.Button9.Visible = False
        '
        'Button8
        '
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button8.Location = New System.Drawing.Point(756, 5)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(88, 41)
        Me.Button8.TabIndex = 40
        Me.Button8.Text = "&Fine     "
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button7
        '
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.Location = New System.Drawing.Point(35, 118)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(160, 21)
        Me.Button7.TabIndex = 39
        Me.Button7.Visible = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(299, 5)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(24, 18)
        Me.PictureBox2.TabIndex = 36
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(222, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(24, 18)
        Me.PictureBox1.TabIndex = 35
        Me.PictureBox1.TabStop = False
        '
        'Button6
        '
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.Location = New System.Drawing.Point(192, 20)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(24, 23)
        Me.Button6.TabIndex = 34
        '
        'Button5
        '
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.Location = New System.Drawing.Point(169, 20)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(24, 23)
        Me.Button5.TabIndex = 33
        '
        'Button3
        '
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(27, 20)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(24, 23)
        Me.Button3.TabIndex = 31
        '
        'Button2
        '
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(4, 20)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(24, 23)
        Me.Button2.TabIndex = 30
        '
        'PictureBox6
        '
        Me.PictureBox6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox6.Location = New System.Drawing.Point(772, 102)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(618, 627)
        Me.PictureBox6.TabIndex = 48
        Me.PictureBox6.TabStop = False
        Me.PictureBox6.Visible = False
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = My.Resources.Smile1
        Me.PictureBox7.Location = New System.Drawing.Point(343, 294)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox7.TabIndex = 49
        Me.PictureBox7.TabStop = False
        Me.PictureBox7.Visible = False
        '
        'PictureBox8
        '
        Me.PictureBox8.Image = CType(resources.GetObject("PictureBox8.Image"), System.Drawing.Image)
        Me.PictureBox8.Location = New System.Drawing.Point(475, 244)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(255, 138)
        Me.PictureBox8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox8.TabIndex = 50
        Me.PictureBox8.TabStop = False
        Me.PictureBox8.Visible = False
        '
        'PictureBox9
        '
        Me.PictureBox9.Image = CType(resources.GetObject("PictureBox9.Image"), System.Drawing.Image)
        Me.PictureBox9.Location = New System.Drawing.Point(475, 388)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(255, 86)
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox9.TabIndex = 51
        Me.PictureBox9.TabStop = False
        Me.PictureBox9.Visible = False
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(1118, 62)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(263, 21)
        Me.ComboBox1.TabIndex = 52
        Me.ComboBox1.Text = "ComboBox1"
        Me.ComboBox1.Visible = False
        '
        'PictureBox10
        '
        Me.PictureBox10.Image = CType(resources.GetObject("PictureBox10.Image"), System.Drawing.Image)
        Me.PictureBox10.Location = New System.Drawing.Point(475, 480)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(181, 137)
        Me.PictureBox10.TabIndex = 53
        Me.PictureBox10.TabStop = False
        Me.PictureBox10.Visible = False
        '
        'PictureBox11
        '
        Me.PictureBox11.Image = CType(resources.GetObject("PictureBox11.Image"), System.Drawing.Image)
        Me.PictureBox11.Location = New System.Drawing.Point(273, 480)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(196, 137)
        Me.PictureBox11.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox11.TabIndex = 54
        Me.PictureBox11.TabStop = False
        Me.PictureBox11.Visible = False
        '
        'PicBarCode
        '
        Me.PicBarCode.Location = New System.Drawing.Point(12, 633)
        Me.PicBarCode.Name = "PicBarCode"
        Me.PicBarCode.Size = New System.Drawing.Size(689, 63)
        Me.PicBarCode.TabIndex = 55
        Me.PicBarCode.TabStop = False
        Me.PicBarCode.Visible = False
        '
        'PicQRCode
        '
        Me.PicQRCode.Location = New System.Drawing.Point(12, 537)
        Me.PicQRCode.Name = "PicQRCode"
        Me.PicQRCode.Size = New System.Drawing.Size(97, 90)
        Me.PicQRCode.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicQRCode.TabIndex = 56
        Me.PicQRCode.TabStop = False
        Me.PicQRCode.Visible = False
        '
        'PictureBox12
        '
        Me.PictureBox12.Image = CType(resources.GetObject("PictureBox12.Image"), System.Drawing.Image)
        Me.PictureBox12.Location = New System.Drawing.Point(344, 329)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(70, 77)
        Me.PictureBox12.TabIndex = 57
        Me.PictureBox12.TabStop = False
        Me.PictureBox12.Visible = False
        '
        'Button12
        '
        Me.Button12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button12.Image = CType(resources.GetObject("Button12.Image"), System.Drawing.Image)
        Me.Button12.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button12.Location = New System.Drawing.Point(912, 4)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(115, 41)
        Me.Button12.TabIndex = 58
        Me.Button12.Text = "Invia a      Docuware  "
        Me.Button12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button12.Visible = False
        '
        'CmdInviaMail
        '
        Me.CmdInviaMail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CmdInviaMail.Image = CType(resources.GetObject("CmdInviaMail.Image"), System.Drawing.Image)
        Me.CmdInviaMail.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CmdInviaMail.Location = New System.Drawing.Point(1033, 5)
        Me.CmdInviaMail.Name = "CmdInviaMail"
        Me.CmdInviaMail.Size = New System.Drawing.Size(133, 41)
        Me.CmdInviaMail.TabIndex = 59
        Me.CmdInviaMail.Text = "&Invia mail con allegato"
        Me.CmdInviaMail.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdInviaMail.Visible = False
        '
        'PictureBox13
        '
        Me.PictureBox13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox13.Location = New System.Drawing.Point(846, 89)
        Me.PictureBox13.Name = "PictureBox13"
        Me.PictureBox13.Size = New System.Drawing.Size(618, 627)
        Me.PictureBox13.TabIndex = 60
        Me.PictureBox13.TabStop = False
        Me.PictureBox13.Visible = False
        '
        'PrintForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0F, 13.0F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1476, 762)
        Me.Controls.Add(Me.PictureBox13)
        Me.Controls.Add(Me.CmdInviaMail)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.PictureBox12)
        Me.Controls.Add(Me.PicQRCode)
        Me.Controls.Add(Me.PicBarCode)
        Me.Controls.Add(Me.PictureBox11)
        Me.Controls.Add(Me.PictureBox10)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.PictureBox9)
        Me.Controls.Add(Me.PictureBox8)
        Me.Controls.Add(Me.PictureBox7)
        Me.Controls.Add(Me.PictureBox6)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Combo2)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "PrintForm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBarCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicQRCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Fires even when a child control has focus, because KeyPreview is set to True on the form.
    ''' PageUp and PageDown move the preview by one page.
    ''' </summary>
    Private Sub PrintForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Keys.Prior is PageUp. PaginaCorrente counts from 1 and StartPage from 0, so both must
        ' move together; page 3 is StartPage 2.
        If e.KeyCode = Keys.Prior Then
            ' In a single-line If, every statement after Then depends on the guard. PaginaCorrente
            ' stays at 1 or more, so StartPage never drops below 0.
            If PaginaCorrente > 1 Then PrintPreviewControl1.StartPage -= 1 : PaginaCorrente -= 1 : Label1.Text = "Pagina " & PaginaCorrente & " di " & UltimaPagina
        End If
        ' Keys.Next is PageDown. Paging stops at UltimaPagina, so it must hold the total page
        ' count before the user pages.
        If e.KeyCode = Keys.Next Then
            ' Paging down from page 4 of 5 makes PaginaCorrente 5 and StartPage 4, keeping
            ' StartPage one below the page number shown in Label1.
            If PaginaCorrente < UltimaPagina Then PaginaCorrente += 1 : PrintPreviewControl1.StartPage += 1 : Label1.Text = "Pagina " & PaginaCorrente & " di " & UltimaPagina
        End If

    End Sub

End Class
