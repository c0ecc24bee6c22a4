Imports System.Data.OleDb

Partial Class Form4

    Private Sub Form4_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Annotate waits until a rotation has been computed.
        Button1.Enabled = False

        ' Clearing first keeps the list from doubling when the form is loaded again.
        ComboBox1.Items.Clear()
        ' CN is the shared connection; it is opened only when closed and is left open for the
        ' other handlers.
        If CN.State = ConnectionState.Closed Then CN.Open()

        ' A rotation has one row per crop, so DISTINCT lists each Crop_id once; the test's four
        ' rows give 101, 102 and 103.
        Dim RS_rotation As OleDbCommand = New OleDbCommand("SELECT DISTINCT Crop_id FROM [Annual_Crops_Rotation] ORDER BY Crop_id", CN)
        Dim DA_rotation As OleDbDataAdapter = New OleDbDataAdapter
        DA_rotation.SelectCommand = RS_rotation
        Dim DS_rotation As DataSet = New DataSet
        DA_rotation.Fill(DS_rotation)

        For Each rotation As DataRow In DS_rotation.Tables(0).Rows
            ' Items keep the raw database value, which later handlers pass unchanged as the
            ' Crop_id parameter.
            ComboBox1.Items.Add(rotation("Crop_id"))
        Next
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If CN.State = ConnectionState.Closed Then CN.Open()

        Dim RS_crops As OleDbCommand = New OleDbCommand
        RS_crops.CommandText = "SELECT crop, sowing_day, sowing_month, [duration / day], stage1_frac, stage2_frac, stage3_frac, stage4_frac, Kcb1, Kcb2, Kcb3, Kcb4, [rd_max / cm], shaded_area_max" & _
                               " FROM [Annual_Crops_Rotation] WHERE Crop_id = ? ORDER BY crop_order"
        ' The selected item fills the single ? by position; crop_order puts the crops in the order
        ' they follow each other.
        RS_crops.Parameters.AddWithValue("@Crop_id", ComboBox1.SelectedItem)
        RS_crops.Connection = CN
        Dim DA_crops As OleDbDataAdapter = New OleDbDataAdapter
        DA_crops.SelectCommand = RS_crops
        Dim DS_crops As DataSet = New DataSet
        DA_crops.Fill(DS_crops)
        Dim DT_crops As DataTable = DS_crops.Tables(0)

        ' The crops of the rotation go into cultivo(1 .. Ncult), in the order they follow each other.
        Ncult = DT_crops.Rows.Count
        ' ReDim gives bounds 0 to Ncult; slot 0 stays unused because crops are numbered from 1.
        ReDim cultivo(Ncult)
        ' part is resized on every selection so that its last bound follows the new crop count.
        ReDim part(12, 5, Ncult)
        For cult = 1 To Ncult
            ' DataTable rows are zero-based, hence cult - 1.
            With DT_crops.Rows(cult - 1)
                cultivo(cult).Initialize()
                cultivo(cult).nombre = .Item("crop")
                cultivo(cult).dia_siembra = .Item("sowing_day")
                cultivo(cult).mes_siembra = .Item("sowing_month")
                cultivo(cult).duracion = .Item("duration / day")
                For periodo = 1 To 4
                    ' Column names are built from the stage number, stage1_frac to stage4_frac and
                    ' Kcb1 to Kcb4.
                    cultivo(cult).etapa_frac(periodo) = .Item("stage" & periodo & "_frac")
                    cultivo(cult).Kcbetapa(periodo) = .Item("Kcb" & periodo)
                Next periodo
                cultivo(cult).prof_max = .Item("rd_max / cm")
                cultivo(cult).as_max = .Item("shaded_area_max")
            End With
        Next cult

        crop_type = 0
        ' After these calls the grid and Button1 read the monthly Kcb, prof and ASom arrays,
        ' indexed 1 to 12; for maize sown on 15 April for 150 days, July lies in stage 3 and shows
        ' that stage's Kcb of 1.1.
        Call FRACCION_MENS_ANUALES()
        Call COEF_BASAL_MENS_ANUALES_II()
        Call COEF_MAX()
        Call PROF_RAIZ_MENS()
        Call AREA_SOMBREADA_MENS()

        DataGridView1.Columns.Clear()
        DataGridView1.Columns.Add("month", "month")
        DataGridView1.Columns.Add("Kcb", "Kcb")
        DataGridView1.Columns.Add("rd", "rd / cm")
        DataGridView1.Columns.Add("shaded_area", "shaded_area")
        For mes = 1 To 12
            ' Rounding is for display only; Button1 writes the unrounded array values.
            DataGridView1.Rows.Add(mes, Math.Round(Kcb(mes), 3), Math.Round(prof(mes), 1), Math.Round(ASom(mes), 3))
        Next mes

        Button1.Enabled = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If CN.State = ConnectionState.Closed Then CN.Open()

        ' The rotation's 12 rows replace those already in Batch_Annual_Crops_Growth.
        Dim RS_delete As OleDbCommand = New OleDbCommand("DELETE FROM [Batch_Annual_Crops_Growth] WHERE Crop_id = ?", CN)
        RS_delete.Parameters.AddWithValue("@Crop_id", ComboBox1.SelectedItem)
        ' Deleting first lets the same rotation be annotated again without duplicate months; a row
        ' seeded as (101, 1, 9, 9, 9) is replaced.
        RS_delete.ExecuteNonQuery()

        For mes = 1 To 12
            ' A fresh command is made for each month because AddWithValue appends positional
            ' values, so reusing one command would leave the earlier month's values ahead of the
            ' new ones.
            Dim RS_insert As OleDbCommand = New OleDbCommand("INSERT INTO [Batch_Annual_Crops_Growth] (Crop_id, month, Kcb, [rd / cm], shaded_area) VALUES (?, ?, ?, ?, ?)", CN)
            RS_insert.Parameters.AddWithValue("@Crop_id", ComboBox1.SelectedItem)
            RS_insert.Parameters.AddWithValue("@month", mes)
            RS_insert.Parameters.AddWithValue("@Kcb", Kcb(mes))
            RS_insert.Parameters.AddWithValue("@rd", prof(mes))
            RS_insert.Parameters.AddWithValue("@shaded_area", ASom(mes))
            RS_insert.ExecuteNonQuery()
        Next mes
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
