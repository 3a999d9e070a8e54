' Declares, as fields of the form, the controls and components it shows: status bar panels, a
' ToolBar with fifteen buttons and an ImageList, two labels, a button, a progress bar, a timer,
' open and save file dialogs, and a MenuStrip with its menu items and separators. These
' declarations only reserve references, and each field stays Nothing until an instance is assigned
' to it. Every field except components is declared WithEvents. Methods in this class that name one
' of these fields in a Handles clause are therefore bound to whatever object the field holds, and
' are rebound whenever the field is reassigned.
Partial Public Class FrmMDI
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Disposing an IContainer disposes the components added to it, so non-visual parts such as the
    ''' timer or image list can be released together with it; the field is Nothing until assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' These StatusBarPanel fields appear only after they are added to a StatusBar's Panels
    ''' collection. Their order in that collection, not the order of these declarations, sets their
    ''' left-to-right position.
    ''' </summary>
    Friend WithEvents Logica As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Vuoto As System.Windows.Forms.StatusBarPanel
    Friend WithEvents INS As System.Windows.Forms.StatusBarPanel
    ''' <summary>
    ''' A ToolBar raises a single ButtonClick event for the whole bar, so a handler tells buttons
    ''' apart by comparing e.Button with the ToolBarButton fields below. The numbers in their names
    ''' do not follow declaration order.
    ''' </summary>
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' Toolbar buttons choose their icons by ImageIndex into the list assigned to
    ''' ToolBar.ImageList. Inserting or removing an image here shifts the icon of every button whose
    ''' index lies past that point.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton7 As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' A dialog's FileName should be read only after ShowDialog returns DialogResult.OK; any other
    ''' result means no file was chosen in that call.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' ProgressBar1 is a real progress control and is distinct from the StatusBarPanel field named
    ''' ProgressBar further down.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread through the message loop. Its handler can
    ''' therefore update controls such as ProgressBar1 and Label1 directly, but the form does not
    ''' respond while that handler is running.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ToolBarButton8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton13 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton14 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton15 As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' Despite its name, this is a status bar panel with no built-in progress display, not a
    ''' ProgressBar control.
    ''' </summary>
    Friend WithEvents ProgressBar As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Descrizione As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' The MenuStrip mixes ToolStripMenuItem and ToolStripSeparator entries. Code that walks a
    ''' DropDownItems collection must check each entry's type before casting it to
    ''' ToolStripMenuItem, because separators such as MenuItem5 are not menu items.
    ''' </summary>
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem48 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem56 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem58 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem53 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem54 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem67 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuGesTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem59 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem66 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem46 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem74 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem75 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem76 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem42 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem39 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem70 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem71 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem72 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem73 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem51 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem63 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItem64 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Items named after their menu text are the same type as the numbered MenuItem fields, and
    ''' both kinds can appear in Handles clauses. A menu item that has its own DropDownItems still
    ''' raises Click when its submenu is opened.
    ''' </summary>
    Friend WithEvents ReportSpeseStraordinarieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportSituazioneCommesseOperativeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportaDatiDaContabilitàToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem31 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EliminaUnelaborazioneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem35 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArchiviazioneStoricaDeiDatiCASHFLOWECreazioneFileExcelConIDettagliToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SOLOArchiviazioneSuExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoScritturePrimanotaDaRiclassificareMAGOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoContiAnaliticaNoCommessaRettificatoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListaClientiSenzaGruppoCommessaScritturePrimanotaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ListaRigheIncompleteDaPartitariToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListaPartiteIncompleteGruppoEoCommessaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoScritturePrimaNotaMAGOConCommessaErrataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoPartiteMAGOConCommessaErrataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoPartiteBloccateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoPartiteAperteDalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoPartiteSenzaPrimanotaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElencoRigheBCOPriveDiGruppoOCommessaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListaRigheIncompleteBCORicalcolatoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' These separator-delimited items are ordinary ToolStripMenuItem fields. Their position in the
    ''' menu comes from the collection they are added to, not from where they are declared here.
    ''' </summary>
    Friend WithEvents GesationeAccontiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GestioneRegistrazioniPrevisionaliDiFineMeseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' As with every WithEvents field here, assigning a new item to this field at run time moves
    ''' Handles-bound handlers from the old item to the new one. It does not remove the old item
    ''' from the menu it belongs to.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
End Class
