' Fills ComboBox1 with the commessa codes from CC_CommesseGruppo, sets today's date in TextBox2,
' gives the three text boxes their Tag strings and passes each one to AllineaCampi. The ADODB
' recordset reads from the shared connection Db and is closed after the loop.
Imports ADODB

Partial Public Class Frm_CommesseIntercompany
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents CheckBox2 As CheckBox

    ''' <summary>
    ''' Overwritten on every row read at load, so it ends with the last row's start year, or stays 0
    ''' if the query returns no rows.
    ''' </summary>
    Dim AnnoPartenza As Integer

    Private Sub CmdFine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFine.Click
        Me.Close()
    End Sub

    Private Sub Frm_CommesseIntercompany_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim rs As Recordset

        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()


        rs = New Recordset
        ' Grouping on both columns lists a commessa once per distinct start year, so duplicates
        ' can appear.
        rs.Open("Select Commessa, AnnoPartenza from CC_CommesseGruppo Group By Commessa, AnnoPartenza Order By Commessa", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Do While Not rs.EOF
            ComboBox1.Items.Add(rs.Fields("Commessa").Value)
            AnnoPartenza = rs.Fields("AnnoPartenza").Value
            rs.MoveNext()
        Loop
        rs.Close()


        ' The date is written day first, with two-digit day and month and a four-digit year.
        TextBox2.Text = Format(Now, "dd/MM/yyyy")

        TextBox1.Tag = "0,15,2,D,Ricarico,true"
        TextBox2.Tag = "2,10,0,S,DataSituazione,true"
        TextBox3.Tag = "0,15,2,D,RicaricoArredi,true"

        ' These calls come after the Tag strings are assigned, so AllineaCampi sees them on each
        ' box.
        AllineaCampi(TextBox1)
        AllineaCampi(TextBox2)
        AllineaCampi(TextBox3)
    End Sub

End Class
