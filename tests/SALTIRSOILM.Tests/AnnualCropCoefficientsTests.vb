Public Class AnnualCropCoefficientsTests

    ' Crop_id, crop_order, crop, sowing day and month, duration, four stage fractions, four stage Kcb, rd_max, shaded_area_max.
    Private Const Rotations As String =
        "INSERT INTO Annual_Crops_Rotation VALUES " &
        "(101, 1, 'maize', 15, 4, 150, 0.2, 0.3, 0.3, 0.2, 0.15, 0.6, 1.1, 0.5, 100, 0.9)," &
        "(102, 1, 'barley', 1, 11, 220, 0.1, 0.2, 0.45, 0.25, 0.2, 0.7, 1.05, 0.3, 80, 0.8)," &
        "(102, 2, 'beans', 1, 7, 90, 0.2, 0.3, 0.3, 0.2, 0.15, 0.5, 1.0, 0.4, 60, 0.7)," &
        "(103, 1, 'radish', 1, 1, 90, 0.1, 0.15, 0.15, 0.6, 0.2, 0.5, 0.9, 0.6, 30, 0.5);"

    Private Shared Function Monthly(ByVal form As Form4, ByVal column As Integer) As Double()
        Return form.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CDbl(r.Cells(column).Value)).ToArray()
    End Function

    <Fact>
    Public Sub ARotationGivesItsMonthlyKcbRootDepthAndShadeAndAnnotateWritesThem()
        Dim file As String = NewDatabase(Rotations & "INSERT INTO Batch_Annual_Crops_Growth VALUES (101, 1, 9, 9, 9);")
        UseDatabase(file)
        OnUiThread(
            Sub()
                Dim form As Form4 = MyProject.Forms.Form4
                form.Show()
                Assert.Equal({101L, 102L, 103L}, form.ComboBox1.Items.Cast(Of Long)().ToArray())
                Assert.False(form.Button1.Enabled)

                ' Maize from 15 April for 150 days: stage 3 fills July, the crop ends in September.
                form.ComboBox1.SelectedItem = 101L
                Dim kcb As Double() = Monthly(form, 1)
                Assert.Equal({0, 0, 0, 0.08, 0.397, 0.633, 1.1, 0.732, 0.183, 0, 0, 0}, kcb)
                Assert.Equal(100.0, Monthly(form, 2)(6))
                Assert.Equal(0.9, Monthly(form, 3)(6))
                form.Button1.PerformClick()
                Dim written As DataTable = Query(file, "SELECT month, Kcb, [rd / cm], shaded_area FROM Batch_Annual_Crops_Growth WHERE Crop_id = 101 ORDER BY month")
                Assert.Equal(Enumerable.Range(1, 12).Select(Function(m) CLng(m)), written.Rows.Cast(Of DataRow)().Select(Function(r) CLng(r(0))))
                Assert.Equal(1.1, CDbl(written.Rows(6)(1)), 9)
                Assert.Equal(0.0, CDbl(written.Rows(0)(1)))

                ' Barley from 1 November runs across the new year; beans follow in July.
                form.ComboBox1.SelectedItem = 102L
                kcb = Monthly(form, 1)
                Assert.Equal(1.05, kcb(1))
                Assert.Equal(1.05, kcb(2))
                Assert.Equal(0.0, kcb(9))
                Assert.True(kcb(6) > 0 And kcb(7) > 0 And kcb(10) > 0)
                form.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub StageDaysAddUpToTheDurationAndAStageMayEndOnAMonthsLastDay()
        UseDatabase(NewDatabase(Rotations))
        OnUiThread(
            Sub()
                Dim form As Form4 = MyProject.Forms.Form4
                form.Show()
                ' 90 days split 9, 13.5, 13.5 and 54 round to 9, 14, 14 and 54; the first stage
                ' gives back the extra day, so the crop ends on 31 March and April is bare.
                form.ComboBox1.SelectedItem = 103L
                Assert.Equal({8S, 14S, 14S, 54S}, cultivo(1).etapa_dias.Skip(1).ToArray())
                Assert.Equal({0.539, 0.654, 0.6, 0}, Monthly(form, 1).Take(4).ToArray())
                form.Close()
            End Sub)
    End Sub

End Class
