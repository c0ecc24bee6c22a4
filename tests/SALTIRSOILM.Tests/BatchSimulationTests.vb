Public Class BatchSimulationTests

    ' Climate 1 (Harness.Station), a two-layer soil, an irrigation water, an annual crop (101) and
    ' a tree crop (5) with their irrigation, and two cases in Batch_Simulations.
    Private Const Cases As String = Station &
        "INSERT INTO Batch_Soil VALUES (1, 1, 0, 30, 35, 40, 25, 0.45, 0.32, 0.15, 1.4, 5, 20, 1.5, 0.5, -2.5), (1, 2, 30, 100, 30, 40, 30, 0.43, 0.30, 0.16, 1.5, 10, 25, 0.8, 1.0, -2.0);" &
        "INSERT INTO Batch_Annual_Crops_Growth VALUES (101,1,0,0,0),(101,2,0,0,0),(101,3,0,0,0),(101,4,0.08,10,0.05),(101,5,0.4,40,0.3),(101,6,0.63,70,0.6)," &
        "(101,7,1.1,100,0.9),(101,8,0.73,100,0.9),(101,9,0.18,60,0.4),(101,10,0,0,0),(101,11,0,0,0),(101,12,0,0,0);" &
        "INSERT INTO Batch_Annual_Crops_Irrigat VALUES (1, 0,0,0,20,60,120,180,150,50,0,0,0, 0,0,0,20,30,30,30,30,25,0,0,0, 1, 40, 30, 20, 10);" &
        "INSERT INTO Batch_Tree_Crops_Growth VALUES (5, 120, 0.3,0.3,0.4,0.5,0.6,0.7,0.7,0.7,0.6,0.5,0.4,0.3, 0.5);" &
        "INSERT INTO Batch_Tree_Crops_Irrigat VALUES (2, 500, 0,0,0.05,0.1,0.15,0.2,0.2,0.15,0.1,0.05,0,0, 300, 0,0,0.05,0.1,0.15,0.2,0.2,0.15,0.1,0.05,0,0, 0.5, 40, 30, 20, 10);" &
        "INSERT INTO Batch_Wat SELECT 1, month, 10, 0.2, 4, 2, 12, 0.5, 3, 3.7 FROM Batch_Clim WHERE Climate_id = 1;" &
        "INSERT INTO Batch_Simulations VALUES (1, 1, 1, 1, 1, 101, 100, 15, 64, 0, 4, 1, 0, 0, 1, 0, 0), (2, 1, 1, 1, 2, 5, 100, 15, 64, 0, 4, 0, 1, 0, 0, 0, 1);"

    Private Shared Function Output(ByVal file As String, ByVal name As String) As DataTable
        Dim table As String = Query(file, "SELECT name FROM sqlite_master WHERE name LIKE 'Output_" & name & "_%'").Rows.Cast(Of DataRow)().Single()(0)
        Return Query(file, "SELECT * FROM " & table)
    End Function

    ''' <summary>
    ''' Runs the named table from the batch window and returns the messages it showed.
    ''' </summary>
    Private Shared Function RunBatch(ByVal table As String) As List(Of String)
        Dim messages As List(Of String) = Nothing
        OnUiThread(
            Sub()
                Dim form As Form5 = MyProject.Forms.Form5
                form.Show()
                form.TextBox1.Text = table
                messages = Answering(AddressOf form.Button1.PerformClick)
                form.Close()
            End Sub)
        Return messages
    End Function

    <Fact>
    Public Sub AnAnnualAndATreeCaseFillEveryOutputTableAndTheirWaterBalancesClose()
        Dim file As String = NewDatabase(Cases)
        UseDatabase(file)
        Assert.Contains("The batch simulation has ended", RunBatch("Batch_Simulations").Single())

        Assert.Equal(24, Output(file, "WBal").Rows.Count)
        Assert.Equal(24, Output(file, "Moist").Rows.Count)
        Dim sums As DataTable = Output(file, "WBsum")
        Assert.Equal(2, sums.Rows.Count)
        ' Annual crops take monthly irrigation, trees a share of the annual amount.
        Assert.Equal({580.0, 500.0}, sums.Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("I / mm"))))
        For Each yearly As DataRow In sums.Rows
            Assert.Equal(1.0, (CDbl(yearly("R / mm")) + CDbl(yearly("I / mm"))) / (CDbl(yearly("ETa / mm")) + CDbl(yearly("D / mm"))), 3)
        Next
        ' Only the soil solutions a case enables get rows.
        Assert.Equal({"1 mean field moisture", "1 drainage", "2 mean field capacity", "2 point saturation"},
                     Output(file, "SSol").Rows.Cast(Of DataRow)().Select(Function(r) r("FID") & " " & r("soil solution")))
        Assert.Equal(48, Output(file, "Salt").Rows.Count)
        ' The irrigation water is the same every month, so each month concentrates every ion by
        ' one factor. Calcite and gypsum leave alkalinity - 2 calcium + 2 sulfate as it was:
        ' 3.7 - 8 + 6 in the water.
        For Each month As DataRow In Output(file, "Salt").Rows
            Assert.Equal(1.7 * CDbl(month("chloride / mM")) / 12, CDbl(month("alkalinity / mN")) - 2 * CDbl(month("calcium / mM")) + 2 * CDbl(month("sulfate / mM")), 6)
        Next
        ' The tree case ran last; its July takes 60 mm of irrigation and 2 of rain, and past 30 mm
        ' the evaporation coefficient keeps only the first day's term.
        Assert.Equal(Kedia(0), Kemax(7), 9)

        ' Chloride stays in solution, so the drainage water holds the irrigation water's chloride
        ' concentrated by irrigation over drainage.
        Dim drainage As DataRow = Output(file, "SSol").Rows(1)
        Assert.Equal(580 / CDbl(sums.Rows(0)("D / mm")), CDbl(drainage("factor")), 6)
        Assert.Equal(12 * CDbl(drainage("factor")), CDbl(drainage("chloride / mM")), 6)
    End Sub

    <Fact>
    Public Sub ACaseWithoutTwelveMonthsOfClimateWritesNothingAndStopsTheBatch()
        Dim file As String = NewDatabase(Cases &
            "INSERT INTO Batch_Clim (Climate_id, month, [R / mm], [Rf / day], [ET0(DD) / mm]) SELECT 7, month, [R / mm], [Rf / day], [ET0(DD) / mm] FROM Batch_Clim WHERE month <= 6;" &
            "INSERT INTO Batch_Simulations SELECT FID + 2, 7, Soil_id, Water_id, Irrigat_id, Crop_id, [sim_depth / cm], [devap / cm], layers, pedotransfer, [ET0 assessment], 1, 0, 0, 0, 0, 0 FROM Batch_Simulations;" &
            "UPDATE Batch_Simulations SET FID = 5 - FID WHERE FID IN (2, 3);")
        UseDatabase(file)
        Dim messages As List(Of String) = RunBatch("Batch_Simulations")
        Assert.Contains("Missed climate data", messages.First())
        Assert.Contains("The batch simulation has ended", messages.Last())
        Assert.Equal({"1"}, Output(file, "WBsum").Rows.Cast(Of DataRow)().Select(Function(r) r("FID").ToString()))
        Assert.Equal(12, Output(file, "WBal").Rows.Count)
    End Sub

    <Fact>
    Public Sub AnEmptyTableNameOnlyShowsTheMessage()
        Dim file As String = NewDatabase(Cases)
        UseDatabase(file)
        Assert.Contains("Write the name of the table of simulation cases", RunBatch(" ").Single())
        Assert.Equal(0, Query(file, "SELECT name FROM sqlite_master WHERE name LIKE 'Output%'").Rows.Count)
    End Sub

End Class
