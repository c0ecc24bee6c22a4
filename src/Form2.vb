' Shows a station's monthly climate as a climogram and lets the user pick a reference
' evapotranspiration (ET0) method, which can then be written back to the database. Choosing a
' station in ComboBox1 reads its location and twelve monthly rows, fills the shared clima arrays
' and the annual sums, and enables only the ET0 methods whose inputs are nonzero. Clicking a
' method computes evt0, redraws the chart and records the choice in EVT_method, which Button1
' reads to pick the target column. CLIMOGRAMA must run before the GRAFICAR routines, because it
' creates Cli_Graphics and sets the shared scale index j that they use.
Imports System.Math
Imports System.Data.OleDb

Partial Class Form2

    ''' <summary>
    ''' Number of Batch_Clim rows found for the selected station; climate data is loaded only when
    ''' it is exactly 12.
    ''' </summary>
    Public nr_BC As Integer

    Private update_ETO As String
    Private nrBC1 As Integer
    Private ET0_name As String

    ''' <summary>
    ''' One flag per ET0 radio button (indexes 0 to 4); the click handlers leave at most one of them
    ''' set.
    ''' </summary>
    Private EVT_method(4) As Boolean

    ''' <summary>
    ''' Recreated from the form on every CLIMOGRAMA call, so GRAFICAR_T_LL and GRAFICAR_EVT depend
    ''' on CLIMOGRAMA having run first.
    ''' </summary>
    Public Cli_Graphics As Graphics
    Public Cli_ExtBox As Rectangle
    Public Cli_IntBox As Rectangle
    Public Cli_AbsFont As Font

    Private Sub Form2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Only the location is changed, moving the form to 0,0 without touching its size.
        Me.SetBounds(0, 0, 0, 0, BoundsSpecified.Location)

        ' No method is available until a station with twelve months of data is chosen.
        For i = 0 To 4
            EVT_method(i) = False
        Next i
        RadioButton1.Enabled = False
        RadioButton2.Enabled = False
        RadioButton3.Enabled = False
        RadioButton4.Enabled = False
        RadioButton5.Enabled = False

        Button1.Enabled = False

        ' CLIMOGRAMA draws in PictureBox1's bounds, with the plot in PictureBox2's.
        Cli_ExtBox = PictureBox1.Bounds
        Cli_IntBox = PictureBox2.Bounds
        Cli_AbsFont = New Font("Comic Sans MS", 7)

        ' DIMENSIONA_VARIABLES_DE_CLIMA must run before CLIMOGRAMA so that TERMINO_MAX_CLIMOGRAMA
        ' can index clima.lluvia(1..12).
        Call CARGAR_ESTACIONES()
        Call DIMENSIONA_VARIABLES_DE_CLIMA()
        Call CLIMOGRAMA()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' The external method (index 4) has no entry in the column list below, so nothing is saved
        ' for it.
        If EVT_method(4) = False Then

            If CN.State = ConnectionState.Closed Then CN.Open()

            fila = 0
            ' fila becomes the index of the set flag; for example, RadioButton3 sets
            ' EVT_method(2), which selects "[ET0(Ha) / mm]".
            While Not EVT_method(fila) = True
                fila = fila + 1
            End While

            Dim index As Object = {"[ET0(Th) / mm]", "[ET0(PM) / mm]", "[ET0(Ha) / mm]", "[ET0(BC) / mm]"}

            For i = 1 To 12

                ' One UPDATE per month writes evt0(i) as a quoted value into the row matching the
                ' station's Climate_id and month i.
                update_ETO = "UPDATE Batch_Clim SET " & index(fila) & " = '" & evt0(i) & "' " & _
                                                        "WHERE Climate_id = " & code.clim & " AND month = " & i
                Dim RS_update As OleDbCommand = New OleDbCommand(update_ETO, CN)
                RS_update.ExecuteNonQuery()
            Next i

        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        Dim RS_station As OleDbCommand = New OleDbCommand
        RS_station.CommandText = "SELECT [Station], [Climate_id], [latitude], [longitude], [altitude / m], [UTMx], [UTMy]" & _
                                    " FROM [Weather_Stations] WHERE [Station] = ? ORDER BY [Climate_id]"
        ' OleDb binds parameters by position to the ?, and an empty string is passed when nothing
        ' is selected.
        RS_station.Parameters.AddWithValue("@Station", If(ComboBox1.SelectedItem, ""))
        RS_station.Connection = CN
        Dim DA_location As OleDbDataAdapter = New OleDbDataAdapter
        DA_location.SelectCommand = RS_station
        Dim DS_location As DataSet = New DataSet
        Dim DT_location As DataTable = New DataTable
        DA_location.Fill(DS_location)
        DT_location = DS_location.Tables(0)

        clima.localidad = DT_location.Rows(0)("Station")
        Try
            ' Latitude and longitude are read as DDMMSS text, and the result carries no sign; for
            ' example, "394530" gives 39 + 45/60 + 30/3600 = 39.758. If parsing fails, the message
            ' is shown and the previous values stay in place.
            clima.latitud = CDbl(Mid(DT_location.Rows(0)("latitude"), 1, 2)) + CDbl(Mid(DT_location.Rows(0)("latitude"), 3, 2)) / 60 + CDbl(Mid(DT_location.Rows(0)("latitude"), 5, 2)) / 3600
            clima.longitud = CDbl(Mid(DT_location.Rows(0)("longitude"), 1, 2)) + CDbl(Mid(DT_location.Rows(0)("longitude"), 3, 2)) / 60 + CDbl(Mid(DT_location.Rows(0)("longitude"), 5, 2)) / 3600
        Catch
            MsgBox("Missed data!", vbExclamation, "SALTIRSOIL_M")
        End Try
        ' A zero altitude later disables the Penman method in SELECCIÓN_CALCULO_ET0.
        clima.altitud = NullToZero(DT_location.Rows(0)("altitude / m"))
        clima.xutm = NullToZero(DT_location.Rows(0)("UTMx"))
        clima.yutm = NullToZero(DT_location.Rows(0)("UTMy"))
        ' code.clim is the key for both the Batch_Clim query below and the UPDATE in
        ' Button1_Click.
        code.clim = NullToZero(DT_location.Rows(0)("Climate_id"))

        ' The grid is rebuilt on each selection and holds a single row for the current station.
        DataGridView1.Width = 660
        DataGridView1.Columns.Clear()
        'Add a column to the control.
        DataGridView1.Columns.Add(1, "Station")
        DataGridView1.Columns.Add(2, "latitude")
        DataGridView1.Columns.Add(3, "longitude")
        DataGridView1.Columns.Add(4, "altitude / m")
        DataGridView1.Columns.Add(5, "UTMx")
        DataGridView1.Columns.Add(6, "UTMy")
        DataGridView1.Rows.Add(clima.localidad, Round(clima.latitud, 3), Round(clima.longitud, 3), _
                               clima.altitud, clima.xutm, clima.yutm)

        Dim RS_climate As OleDbCommand = New OleDbCommand
        ' Ordering by month makes row jj hold month jj+1, which the loading loop relies on.
        RS_climate.CommandText = "SELECT [Climate_id], month, Tavg, Tmax, Tmin, RHavg, RHmax, RHmin, RADIAC, [Sunlight / h], Wind_speed, [R / mm], [ET0(DD) / mm], [Rf / day]" & _
                                 " FROM [Batch_Clim] WHERE [Climate_id] = " & code.clim & " ORDER BY month"
        RS_climate.Connection = CN
        Dim DA_climate As OleDbDataAdapter = New OleDbDataAdapter
        DA_climate.SelectCommand = RS_climate
        Dim DS_climate As DataSet = New DataSet
        Dim DT_climate As DataTable = New DataTable
        DA_climate.Fill(DS_climate)
        DT_climate = DS_climate.Tables(0)
        nr_BC = DT_climate.Rows.Count

        ' With no rows, the chart is cleared and every method is disabled. A count that is neither
        ' 0 nor 12 runs neither branch, so the earlier station's data and controls remain.
        If nr_BC = 0 Then
            Call CLIMOGRAMA()
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton1.Enabled = False
            RadioButton2.Enabled = False
            RadioButton3.Enabled = False
            RadioButton4.Enabled = False
            RadioButton5.Enabled = False
            Button1.Enabled = False

            MsgBox("The climate data for '" & clima.localidad & "' weather station" & vbCrLf & _
                   " have not been found in table 'Batch_Clim'", vbExclamation, "SALTIRSOIL_M")
        End If

        If nr_BC = 12 Then
            ' Reallocating clears the previous station's monthly values before the new ones are
            ' copied in.
            Call DIMENSIONA_VARIABLES_DE_CLIMA()
            For jj = 0 To 11

                ' Index 0 of each array is left unused; months go in slots 1 to 12.
                clima.T(jj + 1) = NullToZero(DT_climate.Rows(jj)("Tavg"))
                clima.Tmax(jj + 1) = NullToZero(DT_climate.Rows(jj)("Tmax"))
                clima.Tmin(jj + 1) = NullToZero(DT_climate.Rows(jj)("Tmin"))
                clima.HRmed(jj + 1) = NullToZero(DT_climate.Rows(jj)("RHavg"))
                clima.HRmax(jj + 1) = NullToZero(DT_climate.Rows(jj)("RHmax"))
                clima.HRmin(jj + 1) = NullToZero(DT_climate.Rows(jj)("RHmin"))
                clima.Rs(jj + 1) = NullToZero(DT_climate.Rows(jj)("RADIAC"))
                clima.insola(jj + 1) = NullToZero(DT_climate.Rows(jj)("Sunlight / h"))
                clima.viento(jj + 1) = NullToZero(DT_climate.Rows(jj)("Wind_speed"))
                clima.lluvia(jj + 1) = NullToZero(DT_climate.Rows(jj)("R / mm"))
                clima.frell(jj + 1) = NullToZero(DT_climate.Rows(jj)("Rf / day"))
                clima.evt0(jj + 1) = NullToZero(DT_climate.Rows(jj)("ET0(DD) / mm"))

            Next jj

            ' These are twelve-month sums, not averages. In this file they are only tested against
            ' zero to decide which methods can run.
            lluviatot = 0
            tempermed = 0
            tempermax = 0
            tempermin = 0
            humedmax = 0
            humedmin = 0
            humedmed = 0
            insolamed = 0
            radiacionmed = 0
            viento = 0
            evaptransmed = 0

            For i = 1 To 12
                lluviatot = lluviatot + clima.lluvia(i)
                tempermed = tempermed + clima.T(i)
                tempermax = tempermax + clima.Tmax(i)
                tempermin = tempermin + clima.Tmin(i)
                humedmax = humedmax + clima.HRmax(i)
                humedmin = humedmin + clima.HRmin(i)
                humedmed = humedmed + clima.HRmed(i)
                insolamed = insolamed + clima.insola(i)
                radiacionmed = radiacionmed + clima.Rs(i)
                viento = viento + clima.viento(i)
                evaptransmed = evaptransmed + clima.evt0(i)
            Next i

            ' Clearing evt0 keeps the previous method's curve off the chart and out of the
            ' climo_max scale.
            For i = 1 To 12
                evt0(i) = 0
            Next i

            Call CLIMOGRAMA()
            Call GRAFICAR_T_LL()

            Call SELECCIÓN_CALCULO_ET0()

        End If

    End Sub

    ''' <summary>
    ''' Each method is enabled only when every input it tests is nonzero, so a zero sum counts as
    ''' missing data.
    ''' </summary>
    Sub SELECCIÓN_CALCULO_ET0()
        If clima.latitud <> 0 And tempermed <> 0 Then
            RadioButton1.Enabled = True
        Else
            RadioButton1.Enabled = False
        End If

        dato_humedad = 0
        dato_radiacion = 0
        ' dato_humedad is 1 when both RH max and min exist, 2 for max only, and 3 for mean only.
        ' It stays 0 when RH max is zero and only RH min exists. Sunshine gives dato_radiacion 1,
        ' but measured radiation overrides it with 2.
        If (clima.latitud <> 0 And clima.altitud <> 0 And tempermax <> 0 And tempermin <> 0 And viento <> 0 And tempermed <> 0) Then
            If (humedmax <> 0 And humedmin <> 0) Then dato_humedad = 1
            If (humedmax <> 0 And humedmin = 0) Then dato_humedad = 2
            If (humedmax = 0 And humedmed <> 0) Then dato_humedad = 3
            If (insolamed <> 0) Then dato_radiacion = 1
            If (radiacionmed <> 0) Then dato_radiacion = 2
        End If
        If (dato_humedad <> 0) And (dato_radiacion <> 0) Then
            RadioButton2.Enabled = True
        Else
            RadioButton2.Enabled = False
        End If

        If clima.latitud <> 0 And tempermed <> 0 And tempermin <> 0 And tempermax <> 0 Then
            RadioButton3.Enabled = True
        Else
            RadioButton3.Enabled = False
        End If

        If clima.latitud <> 0 And tempermed <> 0 And humedmin <> 0 And viento <> 0 Then
            RadioButton4.Enabled = True
        Else
            RadioButton4.Enabled = False
        End If

        If evaptransmed <> 0 Then
            RadioButton5.Enabled = True
        Else
            RadioButton5.Enabled = False
        End If

        ' A new station clears any earlier choice, so Button1 stays disabled until a method is
        ' clicked.
        For i = 0 To 4
            EVT_method(i) = False
        Next i
        Button1.Enabled = False

        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = False
        RadioButton5.Checked = False

    End Sub

    ''' <summary>
    ''' ET0 is computed before CLIMOGRAMA so that the mm axis scale (j) also covers the new evt0
    ''' values. The whole chart is redrawn because CLIMOGRAMA blanks it.
    ''' </summary>
    Private Sub RadioButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        Call EVT0_DIARIA_MENS_THORNTHWAITE()
        Call CLIMOGRAMA()
        Call GRAFICAR_T_LL()
        Call GRAFICAR_EVT()

        Button1.Enabled = True

        For i = 0 To 4
            EVT_method(i) = False
        Next i
        ' Button1_Click reads this flag to write to the "[ET0(Th) / mm]" column.
        EVT_method(0) = True

    End Sub

    Private Sub RadioButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        Call EVT0_DIARIA_MENS_PENMAN()
        Call CLIMOGRAMA()
        Call GRAFICAR_T_LL()
        Call GRAFICAR_EVT()

        Button1.Enabled = True

        For i = 0 To 4
            EVT_method(i) = False
        Next i
        EVT_method(1) = True

    End Sub

    Private Sub RadioButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.Click
        Call EVT0_DIARIA_MENS_HARGREAVES()
        Call CLIMOGRAMA()
        Call GRAFICAR_T_LL()
        Call GRAFICAR_EVT()

        Button1.Enabled = True

        For i = 0 To 4
            EVT_method(i) = False
        Next i
        EVT_method(2) = True

    End Sub

    Private Sub RadioButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.Click
        Call EVT0_DIARIA_MENS_BLANEY()
        Call CLIMOGRAMA()
        Call GRAFICAR_T_LL()
        Call GRAFICAR_EVT()

        Button1.Enabled = True

        For i = 0 To 4
            EVT_method(i) = False
        Next i
        EVT_method(3) = True

    End Sub

    Private Sub RadioButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton5.Click
        Call EVT0_DIARIA_MENS_EXTERNO()
        Call CLIMOGRAMA()
        Call GRAFICAR_T_LL()
        Call GRAFICAR_EVT()

        ' Button1 stays disabled, and Button1_Click skips saving whenever EVT_method(4) is set.
        Button1.Enabled = False

        For i = 0 To 4
            EVT_method(i) = False
        Next i
        EVT_method(4) = True

    End Sub

    Sub CARGAR_ESTACIONES()
        ComboBox1.Items.Clear()

        ' This is the first database access on load, so the shared connection is opened here if
        ' needed.
        If CN.State = ConnectionState.Closed Then CN.Open()

        Dim RS_station As OleDbCommand = New OleDbCommand
        RS_station.CommandText = "SELECT Station, Climate_id FROM [Weather_Stations] ORDER BY Climate_id"
        RS_station.Connection = CN
        Dim DA_station As OleDbDataAdapter = New OleDbDataAdapter
        DA_station.SelectCommand = RS_station
        Dim DS_station As DataSet = New DataSet
        Dim DT_station As DataTable = New DataTable
        DA_station.Fill(DS_station)
        DT_station = DS_station.Tables(0)

        Dim rowCount As Integer
        rowCount = DT_station.Rows.Count

        For Index = 0 To rowCount - 1
            ComboBox1.Items.Add(DT_station.Rows(Index)("Station"))

        Next Index
    End Sub

    ''' <summary>
    ''' Plot area spans x 58 to 350 (292 px, 24.33 px per month) and y 600 up to 260 (340 px, 20
    ''' gridlines 17 px apart).
    ''' </summary>
    Sub CLIMOGRAMA()
        'Creación de escala
        If Cli_Graphics IsNot Nothing Then Cli_Graphics.Dispose()
        ' Drawing goes straight onto the form surface, so it is lost on repaint and Form2_Paint
        ' redraws everything.
        Cli_Graphics = Me.CreateGraphics()
        Cli_Graphics.FillRectangle(Brushes.White, Cli_ExtBox)
        Cli_Graphics.DrawRectangle(Pens.Black, Cli_ExtBox)
        Cli_Graphics.FillRectangle(Brushes.White, Cli_IntBox)
        Cli_Graphics.DrawRectangle(Pens.Black, Cli_IntBox)

        Dim climo_int As Integer

        ' Ticks mark the 11 boundaries between the 12 months.
        For i = 1 To 11
            Cli_Graphics.DrawLine(Pens.Black, CSng(58 + i * 292 / 12), 598, CSng(58 + i * 292 / 12), 602)
        Next i

        For i = 1 To 12
            Cli_Graphics.DrawString(MESBREV(i, 1), Cli_AbsFont, Brushes.Black, CInt(35 + i * 292 / 12), 603)
        Next i

        For i = 1 To 19
            Cli_Graphics.DrawLine(Pens.LightGray, 58, CSng(260 + i * 340 / 20), 350, CSng(260 + i * 340 / 20))
            Cli_Graphics.DrawLine(Pens.Black, 55, CSng(260 + i * 340 / 20), 61, CSng(260 + i * 340 / 20))
            Cli_Graphics.DrawLine(Pens.Black, 347, CSng(260 + i * 340 / 20), 353, CSng(260 + i * 340 / 20))
        Next i

        Cli_Graphics.DrawString("T/ºC", Cli_AbsFont, Brushes.Black, 40, 244)
        Cli_Graphics.DrawString("mm", Cli_AbsFont, Brushes.Black, 345, 244)

        Call TERMINO_MAX_CLIMOGRAMA()

        j = 0
        ' j is the smallest value with climo_max < 200 + 100·j; for example, climo_max 250 gives j
        ' = 1, so the right axis steps 15 mm per gridline up to 300 mm.
        While climo_max >= 200 + 100 * j
            j = j + 1
        End While

        For i = 0 To 20
            ' The left axis runs from 100 down to 0 in steps of 5 °C per 17 px, which is 3.4 px
            ' per °C as used in GRAFICAR_T_LL.
            etiquetaT = Str(100 - 5 * i)
            climo_int = CType(etiquetaT, Integer)

            ' Str adds a leading space, and the x position shifts by digit count to right-align
            ' the labels.
            If climo_int < 10 Then
                Cli_Graphics.DrawString(etiquetaT, Cli_AbsFont, Brushes.Black, 44, 253 + i * 340 / 20)
            Else
                If climo_int > 99 Then
                    Cli_Graphics.DrawString(etiquetaT, Cli_AbsFont, Brushes.Black, 33, 253 + i * 340 / 20)
                Else
                    Cli_Graphics.DrawString(etiquetaT, Cli_AbsFont, Brushes.Black, 38, 253 + i * 340 / 20)
                End If
            End If

            ' The right mm axis runs (10 + 5·j) mm per gridline, which matches the 17/(10 + j·5)
            ' px-per-mm factor in the plot routines.
            Cli_Graphics.DrawString(Str((10 + 5 * j) * (20 - i)), Cli_AbsFont, Brushes.Black, 350, 253 + i * 340 / 20)
        Next i

    End Sub

    Sub GRAFICAR_EVT()

        For i = 1 To 11
            ' Points sit at month centres: (1100 + 584·i)/24 = 58 + 24.33·(i − 0.5), so i = 1
            ' gives x ≈ 70.2.
            Cli_Graphics.DrawLine(Pens.Green, CSng((1100 + i * 584) / 24), CSng(600 - 17 / (10 + j * 5) * evt0(i)), CSng((1684 + i * 584) / 24), CSng(600 - 17 / (10 + j * 5) * evt0(i + 1)))
        Next i

    End Sub

    Sub GRAFICAR_T_LL()

        For i = 1 To 11
            ' Temperature is 3.4 px per °C above the 600 baseline, so negative temperatures fall
            ' below the axis. Rainfall uses the same mm scale as ET0.
            Cli_Graphics.DrawLine(Pens.Red, CSng((1100 + i * 584) / 24), CSng(600 - 3.4 * clima.T(i)), CSng((1684 + i * 584) / 24), CSng(600 - 3.4 * clima.T(i + 1)))
            Cli_Graphics.DrawLine(Pens.Blue, CSng((1100 + i * 584) / 24), CSng(600 - 17 / (10 + j * 5) * clima.lluvia(i)), CSng((1684 + i * 584) / 24), CSng(600 - 17 / (10 + j * 5) * clima.lluvia(i + 1)))
        Next i

    End Sub

    ''' <summary>
    ''' Both rainfall and ET0 feed the maximum, so both curves fit inside the right axis.
    ''' </summary>
    Sub TERMINO_MAX_CLIMOGRAMA()
        climo_max = 0
        For i = 1 To 12
            If clima.lluvia(i) > climo_max Then climo_max = clima.lluvia(i)
            If evt0(i) > climo_max Then climo_max = evt0(i)
        Next i
    End Sub

    Sub DIMENSIONA_VARIABLES_DE_CLIMA()
        ' ReDim without Preserve gives 13 zeroed elements (0 to 12) and discards any earlier
        ' values.
        ReDim clima.T(12)
        ReDim clima.Tmax(12)
        ReDim clima.Tmin(12)
        ReDim clima.HRmed(12)
        ReDim clima.HRmax(12)
        ReDim clima.HRmin(12)
        ReDim clima.Rs(12)
        ReDim clima.insola(12)
        ReDim clima.lluvia(12)
        ReDim clima.frell(12)
        ReDim clima.viento(12)
        ReDim clima.evt0(12)
    End Sub

    ''' <summary>
    ''' Redraws the chart, temperature and rain curves, and ET0 curve on every paint, since
    ''' CreateGraphics output does not persist.
    ''' </summary>
    Private Sub Form2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Call CLIMOGRAMA()
        Call GRAFICAR_T_LL()
        Call GRAFICAR_EVT()
    End Sub

End Class
