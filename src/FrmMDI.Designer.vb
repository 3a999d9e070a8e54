Partial Class FrmMDI
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripMenuItem8 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ElencoFattureSenzaRiferimentiPagamentoToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem9 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoClientiSenzaCommessaToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents GestioneDatialberghiToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem10 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents SoggettiToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents CommesseToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents DestinatariAvvisiToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As Windows.Forms.ToolStripSeparator
    Friend WithEvents GestioneScadenzeToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox1 As Windows.Forms.PictureBox
    Friend WithEvents TestGestioneOrdiniToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents VociToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestGraficoToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ApprovaOrdiniToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button2 As Windows.Forms.Button
End Class
