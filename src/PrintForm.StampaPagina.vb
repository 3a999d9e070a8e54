Imports System.Data.OleDb
Imports System.Math
Imports ADODB
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Object
Partial Public Class PrintForm
    Inherits System.Windows.Forms.Form

#Region " Dichiarazioni varie "
    ' some fonts that we will use for writing to the page
    ' A pen to draw with
#End Region

    ''' <summary>
    ''' Runs once per page. TipoStampa picks the report, and codes that share a Case share a
    ''' routine. A code with no Case draws a blank page. The handler never sets HasMorePages, so
    ''' each report routine decides whether another page follows.
    ''' </summary>
    Private Sub _PDoc_PrintPage(ByVal sender As System.Object, ByVal e As PrintPageEventArgs) Handles _PDoc.PrintPage
        ' Which document are we printing
        Select Case TipoStampa
            Case 0 'Situazione lavoro (07/10/18)
                creaStatoAvanzamentoLavori(e)
            Case 1 'Analisi FORECAST
                StampaFORECASH(e)
            Case 2 'Situazione scritture a ZERO
                StampaScrittureZoppeMAGO(e)
            Case 3 'Etichette
                ' Iniz is cleared before every label page, not once per job.
                Iniz = False
                StampaEtichetteDDT(e)
            Case 1001 'Scheda economica e finanziaria di un fornitore
                StampaSchedaFornitore(e)
            Case 1002 'Riepilogo finanziario di commessa
                RiepilogoFinanziarioDiCommessa(e)
            Case 1003 'Checklist stato lavorazione
                StampaCheckPagato(e)
            Case 1004, 3004, 11004, 13004 'Analisi finanziaria di un fornitore
                StampaEconomicoFinanziarioPerFornitore_New(e, Gruppo)
            Case 1005 'Stampa ordinato/autorizzato lato ACQUISTI
                StampaAutorizzatoOrdinato(e)
            Case 1006, 4006, 5006 'Riepilogo avanazmento lavori
                RiepilogoAvanzamentoLavori(e)
            Case 1007 'Lista di scadenze per il pagamento
                ListaSAL(e)
            Case 1008 'Stampa ordinato/ricevuto lato RICEZIONE
                StampaOrdinatoEseguito(e)
            Case 1009 'Stampa economico/fatturato lato CONTABILITA
                StampaEseguitoFatturato(e)
            Case 1010 'Stampa autorizzato/budget lato DIREZIONE
                StampaBudgetAutorizzato(e)
            Case 1014, 2014
                StampaEconomicoFinanziarioAttivo(e)
            Case 1015
                StampaEconomicoFinanziarioAttivoRiepilogo(e)
            Case 1914
                StampaEconomicoFinanziarioPassivo(e)
            Case 2002 'Riepilogo finanziario di commessa senza AUT
                RiepilogoFinanziarioDiCommessa_A4(e)
            Case 2024
                StampaEconomicoFinanziarioAttivoVer2(e)
            Case 3002, 3003 'Riepilogo finanziario di commessa Direzione centralizzata
                RiepilogoFinanziarioDiCommessa_Direzione(e, Gruppo)
            Case 3302
                PrevisioneSALAttivi(e, Gruppo)
            Case 3500
                Report_GrandHotel_Direzionale(e)
            Case 3501
                Report_GrandHotel_1(e)
            Case 3502
                Report_GrandHotel_ControlloGestione(e)
            Case 3902 'Riepilogo finanziario di commessa Direzione centralizzata
                RiepilogoFinanziarioDiCommessa_Direzione_Riepilogo(e, Gruppo)
            Case 4000 'Certificato di pagamento
                StampaCertificato(e)
            Case 4001
                StampaAvanzamentoLavori(e)
            Case 5000
                StampaRichiestaAutorizzazione(e)
            Case 5001
                StampaRichiestaAcquisto(e)
            Case 5014
                StampaEconomicoFinanziarioAttivoElencoSAL(e)
            Case 5501
                StampaApprovazioneOrdineAcquisto(e)
            Case 6000
                StampaCartaIntestata(e)
            Case 7001
                StampaSchedaScadenze(e)
            Case 7002, 7003, 7004
                StampaElencoScadenze(e)
            Case 7013
                StampaElencoPolizze(e)
            Case 8000
                StampaMandatoPagamento(e)
            Case 8005 'Stampa ordinato/autorizzato lato ACQUISTI
                StampaAutorizzatoOrdinato_DirezioneCantieri(e)
            Case 8008 'Stampa ordinato/ricevuto lato RICEZIONE IN DIREZIONE
                StampaOrdinatoEseguito_DirezioneCantieri(e)
            Case 8100
                StampaRichiestaEmissioneFattura(e)
            Case 9002 'Riepilogo finanziario di commessa senza AUT
                RiepilogoFinanziarioDiCommessa_A4_DirezioneCantieri(e)
            Case 9010 'Stampa autorizzato/budget lato DIREZIONE
                StampaBudgetAutorizzato_DirezioneCantieri(e)
        End Select
    End Sub

    ''' <summary>
    ''' Runs once per job, before the first page, so the page counter and fonts start fresh each
    ''' time. GraphicsUnit.World sizes these fonts in the page's world units, not points.
    ''' </summary>
    Private Sub _PDoc_BeginPrint(ByVal sender As System.Object, ByVal e As PrintEventArgs) Handles _PDoc.BeginPrint
        _currentPage = 0
        _headerFont = New Font("Arial", 24, FontStyle.Underline, GraphicsUnit.World)
        _bodyFont = New Font("Arial", 12, GraphicsUnit.World)
    End Sub

    ''' <summary>
    ''' Disposes the fonts made in BeginPrint, so they must not be used after the job ends. Copies
    ''' the last page number and clears AvvioStampa so Resize can size the preview again.
    ''' </summary>
    Private Sub _PDoc_EndPrint(ByVal sender As System.Object, ByVal e As PrintEventArgs) Handles _PDoc.EndPrint
        _headerFont.Dispose()
        _bodyFont.Dispose()
        UltimaPaginaDI = UltimaPagina
        AvvioStampa = False
    End Sub

#Region "Utility functions"
    Private Sub DrawRect(ByVal g As System.Drawing.Graphics, ByVal p As System.Drawing.Pen, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single)
        g.DrawRectangle(p, CInt(left), CInt(top), CInt(width), CInt(height))
    End Sub

    Private Sub DrawLine(ByVal g As Graphics, ByVal p As Pen, ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single)
        ' CInt rounds half to even, so 10.5 becomes 10 and 11.5 becomes 12.
        g.DrawLine(p, CInt(X1), CInt(Y1), CInt(X2), CInt(Y2))
    End Sub

    Private Sub PrintForm_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim myPen As New System.Drawing.Pen(Color.Gray, 1)
        Dim myPen2 As New System.Drawing.Pen(Color.White, 1)
        ' A gray line at y=53 over a white line at y=54 gives an etched separator. Both are
        ' redrawn on every Paint.
        e.Graphics.DrawLine(myPen, 0, 53, Me.Width, 53)
        e.Graphics.DrawLine(myPen2, 0, 54, Me.Width, 54)
        myPen.Dispose()
        myPen2.Dispose()
    End Sub

    Private Sub PrintForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            ' The preview fills the form minus margins. A 1000x700 form gives a 990x600 preview,
            ' which leaves room for the band above the separator at y=53.
            If AvvioStampa = False Then
                PrintPreviewControl1.Width = Me.Width - 10
                PrintPreviewControl1.Height = Me.Height - 100
            End If
        Catch ex As Exception
            'Non fare nulla sopprime problemi a schermo
        End Try
    End Sub

#End Region

End Class
