Imports ADODB

Partial Public Class Frm_Operativo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The years (this one and the ten before) and the months, DataLimite as dd/MM/yyyy HH:mm:ss
    ''' (the designer's format) at this moment, then the lists of the chosen company.
    ''' </summary>
    Private Sub Frm_Operativo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ComboBox3.Items.Clear()
        For Anno As Integer = Year(Now) To Year(Now) - 10 Step -1
            ComboBox3.Items.Add(CStr(Anno))
        Next
        ComboBox3.SelectedIndex = 0
        ComboBox4.SelectedIndex = Month(Now) - 1
        DataLimite.Value = Now
        RadioButton1_CheckedChanged(sender, e)
    End Sub

    ''' <summary>
    ''' The company picks the ERP database, as Button24 does, the suffix of its CC_ tables (CC, IE as
    ''' in the schema; the queries read CC_Fatturato_Correzioni_ and CC_TAG_ with it), and the jobs
    ''' ("Job - Description", the form the prints split at " - ") and cost centres (first item
    ''' empty: all) read from it.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        NDataBase = If(RadioButton2.Checked, "DorbeVan_Net", "Briririo_Net")
        SuffissoTabelle = If(RadioButton2.Checked, "IE", "CC")
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()
        ComboBox2.Items.Add("")
        Dim Rs As New ADODB.Recordset
        Rs.Open("Select Job, Description from " & NDataBase & ".dbo.MA_Jobs Order By Job", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not Rs.EOF
            ComboBox1.Items.Add(Rs.Fields("Job").Value & " - " & Rs.Fields("Description").Value)
            Rs.MoveNext()
        Loop
        Rs.Close()
        Rs.Open("Select CostCenter, Description from " & NDataBase & ".dbo.MA_CostCenters Order By CostCenter", Db, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Do While Not Rs.EOF
            ComboBox2.Items.Add(Rs.Fields("CostCenter").Value & " - " & Rs.Fields("Description").Value)
            Rs.MoveNext()
        Loop
        Rs.Close()
        Commessa = ""
        CentroCosto = ""
    End Sub

    ''' <summary>The job and the cost centre the queries read are the codes before " - ".</summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged, ComboBox2.SelectedIndexChanged
        Commessa = Split(ComboBox1.Text, " - ")(0)
        CentroCosto = Split(ComboBox2.Text, " - ")(0)
    End Sub

End Class
