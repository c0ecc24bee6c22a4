''' <summary>
''' Drives the ET0 window, Form2, over the Station rows and variants of them. It checks which method
''' buttons are enabled for the climate data a station has. It checks that each method's monthly
''' values in the shared evt0 array fall in plausible ranges and that Button1 writes them to that
''' method's Batch_Clim column. It also covers the message for a station without climate rows, zero
''' Thornthwaite ET0 in freezing months, and which humidity and radiation data Penman-Monteith
''' takes.
''' </summary>
Public Class ReferenceEvapotranspirationTests

    ''' <summary>
    ''' Flags in button order 1 to 5, compared with whole arrays below.
    ''' </summary>
    Private Shared Function Enabled(ByVal form As Form2) As Boolean()
        Return {form.RadioButton1.Enabled, form.RadioButton2.Enabled, form.RadioButton3.Enabled, form.RadioButton4.Enabled, form.RadioButton5.Enabled}
    End Function

    <Fact>
    Public Sub EachMethodGivesTwelveMonthlyValuesAndAnnotateWritesThemToItsColumn()
        Dim file As String = NewDatabase(Station)
        UseDatabase(file)
        OnUiThread(
            Sub()
                Dim form As Form2 = MyProject.Forms.Form2
                form.Show()
                form.ComboBox1.SelectedItem = "Lleida"
                Assert.Equal(41.625, form.DataGridView1.Rows(0).Cells(1).Value)
                Assert.Equal({True, True, True, True, True}, Enabled(form))

                ' Each method's button is paired with the Batch_Clim column Button1 writes for it;
                ' button 5 is left out because it only shows ET0(DD).
                For Each method In {Tuple.Create(form.RadioButton1, "ET0(Th) / mm"), Tuple.Create(form.RadioButton2, "ET0(PM) / mm"),
                                    Tuple.Create(form.RadioButton3, "ET0(Ha) / mm"), Tuple.Create(form.RadioButton4, "ET0(BC) / mm")}
                    method.Item1.PerformClick()
                    ' evt0 is the shared monthly array indexed 1 to 12, so monthly(0) is January
                    ' and monthly(6) is July.
                    Dim monthly As Double() = Enumerable.Range(1, 12).Select(Function(m) evt0(m)).ToArray()
                    ' Loose bounds only: a yearly sum of 600 to 1600 mm and a July above three
                    ' times January.
                    Assert.InRange(monthly.Sum(), 600, 1600)
                    Assert.True(monthly(6) > 3 * monthly(0), method.Item2)

                    form.Button1.PerformClick()
                    ' The values are read back through a separate connection and compared to 6
                    ' decimals.
                    Dim written As Double() = Query(file, "SELECT [" & method.Item2 & "] FROM Batch_Clim WHERE Climate_id = 1 ORDER BY month").
                        Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r(0))).ToArray()
                    For m = 0 To 11
                        Assert.Equal(monthly(m), written(m), 6)
                    Next
                Next
                ' July's minimum humidity of 30 %, 11 h of sunshine in about 14.8 h of daylight and
                ' 2.2 m/s of wind take FAO-24's middle row for Blaney-Criddle.
                Assert.Equal(31 * (-2.15 + 1.38 * Module2.f(7)), evt0(7), 9)

                ' The default data are the ET0(DD) column itself, so there is nothing to annotate.
                form.RadioButton5.PerformClick()
                ' 160 is July's ET0(DD) in the Station rows.
                Assert.Equal(160.0, evt0(7))
                Assert.False(form.Button1.Enabled)
                form.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub AStationWithoutClimateShowsTheMessageAndDisablesEveryMethod()
        ' Climate_id 9 has no Batch_Clim rows.
        UseDatabase(NewDatabase(Station & "INSERT INTO Weather_Stations VALUES ('Empty', 9, '400000', '000000', 10, 0, 0);"))
        OnUiThread(
            Sub()
                Dim form As Form2 = MyProject.Forms.Form2
                form.Show()
                form.ComboBox1.SelectedItem = "Lleida"
                ' A method is chosen first so the check covers buttons that were already on.
                form.RadioButton3.PerformClick()
                Dim messages As List(Of String) = Answering(Sub() form.ComboBox1.SelectedItem = "Empty")
                Assert.Contains("have not been found in table 'Batch_Clim'", messages.Single())
                Assert.Equal({False, False, False, False, False}, Enabled(form))
                Assert.False(form.Button1.Enabled)
                form.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub FreezingMonthsGiveNoThornthwaiteET0AndANewStationAsksForAMethodAgain()
        ' The cold climate copies only Tavg, lowered by 8, and the rain: January 6 - 8 = -2,
        ' December 7 - 8 = -1, July 24 - 8 = 16.
        UseDatabase(NewDatabase(Station & "INSERT INTO Weather_Stations VALUES ('Cold', 2, '413730', '003740', 200, 0, 0);" &
            "INSERT INTO Batch_Clim (Climate_id, month, Tavg, [R / mm]) SELECT 2, month, Tavg - 8, [R / mm] FROM Batch_Clim WHERE Climate_id = 1;"))
        OnUiThread(
            Sub()
                Dim form As Form2 = MyProject.Forms.Form2
                form.Show()
                form.ComboBox1.SelectedItem = "Lleida"
                form.RadioButton1.PerformClick()
                form.ComboBox1.SelectedItem = "Cold"
                ' A new station clears the method, so Button1 waits until one is clicked again.
                Assert.False(form.Button1.Enabled)

                ' January at -2 C and December at -1 C.
                form.RadioButton1.PerformClick()
                Assert.Equal({0.0, 0.0}, {evt0(1), evt0(12)})
                Assert.InRange(evt0(7), 100, 200)
                form.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub PenmanMonteithNeedsWindAndTakesTheHumidityAndRadiationAStationHas()
        ' {0} is the Climate_id, {1} the humidity and radiation columns copied, {2} a wind factor,
        ' which is 0 for Windless.
        Dim copy As String = "INSERT INTO Batch_Clim (Climate_id, month, Tavg, Tmax, Tmin, {1}, Wind_speed, [R / mm]) SELECT {0}, month, Tavg, Tmax, Tmin, {1}, Wind_speed * {2}, [R / mm] FROM Batch_Clim WHERE Climate_id = 1;"
        UseDatabase(NewDatabase(Station &
            "INSERT INTO Weather_Stations VALUES ('Measured', 2, '413730', '003740', 200, 0, 0), ('Windless', 3, '413730', '003740', 200, 0, 0), ('Sunshine', 4, '413730', '003740', 200, 0, 0);" &
            String.Format(copy, 2, "RHavg, RADIAC", 1) & String.Format(copy, 3, "RHmax, [Sunlight / h]", 0) & String.Format(copy, 4, "RHmax, [Sunlight / h]", 1)))
        OnUiThread(
            Sub()
                Dim form As Form2 = MyProject.Forms.Form2
                form.Show()

                ' Mean humidity alone, and measured radiation, which Penman-Monteith then uses.
                form.ComboBox1.SelectedItem = "Measured"
                Assert.Equal({3, 2}, {dato_humedad, dato_radiacion})
                ' Measured copies no RHmin, no sunshine hours and no ET0(DD), and buttons 4 and 5
                ' are off.
                Assert.Equal({True, True, True, False, False}, Enabled(form))
                form.RadioButton2.PerformClick()
                Assert.InRange(evt0(7), 120, 220)

                form.ComboBox1.SelectedItem = "Windless"
                ' Zero wind leaves both data codes at 0 and turns button 2 off, while buttons 1
                ' and 3 stay on.
                Assert.Equal({0, 0}, {dato_humedad, dato_radiacion})
                Assert.Equal({True, False, True, False, False}, Enabled(form))

                ' Maximum humidity alone, and radiation from the hours of sunshine.
                form.ComboBox1.SelectedItem = "Sunshine"
                Assert.Equal({2, 1}, {dato_humedad, dato_radiacion})
                Assert.True(form.RadioButton2.Enabled)
                form.RadioButton2.PerformClick()
                Assert.InRange(evt0(7), 120, 220)
                form.Close()
            End Sub)
    End Sub

End Class
