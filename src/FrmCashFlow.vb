Imports ADODB

Public Class FrmCashFlow

    Private Sub FrmCashFlow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rs As New Recordset

        ' The reports take the first two characters of ComboBox1 as the company code (AA_Aziende.Codice).
        ' The blank entry prints the group (PrintForm.ForeCash.vb).
        ComboBox1.Items.Add("")
        rs.Open("Select Codice, Descrizione from AA_Aziende where Attiva = 1 order By Codice", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not rs.EOF
            ComboBox1.Items.Add(rs!Codice & " - " & rs!Descrizione)
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    Private Sub FrmCashFlow_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' FrmMDI sets the flag before Show and allows one open window; closing clears it.
        frm_CashFlow_attivo = False
    End Sub

End Class
