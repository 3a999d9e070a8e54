Partial Class Frm_BCo
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoMovimentiNonAssociatiToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoContiperControlloNonRiclassificatiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RiepilogoVociTempiToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoCompletoTempiToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CommesseConScrittureDaAssociareToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConfrontoAnaliticaPrimanotaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ControlloDigitazioneDateInizioCompetenzaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AssociazioneScrittureAnaliticaAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoScrittureNonAssociabilianaliticaVociDelBCoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoScrittureNonAssociabiliPerMancanzaVoceNelBCoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AssociaScrittureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents ElencoScrittureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoVociTempiDaspalmareToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoVociAgganciabiliPerNumeroTargaVeicoloToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerificaAssociazioneContiConCentroDiCostoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoScrittureSenzaImportoPerAnaliticaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GestioneTabellaContropartiteStatoPatrimonialeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GestioneMastroClientiEFornitoriIntercompanyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GestioneTabellaContiImpropriregstrazioneInteressiSuBCoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ControlloErroriAssociazioneScrittureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestDispalmaAutomaticoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
End Class
