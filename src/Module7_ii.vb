''' <summary>
''' Runs a batch of soil water and salt simulations from an Access database opened through the Jet
''' OLEDB provider, and writes the results back into that database. EJECUCION_POR_LOTES_2 drives the
''' batch. It creates five output tables whose names carry the stamp from ESTABLECER_FECHA, and it
''' reads the constant tables once through the three LECTURA_ readers. Then, for each FID in
''' input_table, it loads soil, climate, crop, irrigation and water-quality rows into module-level
''' and shared arrays, calls the model routines in a fixed order and inserts that case's rows.
''' NullToZero turns every missing or non-numeric cell into 0, so blank inputs reach the model as
''' zeros. ACTUALIZAR_PROGRESO reports each finished case on Form11, which is closed together with
''' the connection when the loop ends.
''' </summary>
Module Module7_ii

    ''' <summary>
    ''' The connection string is concatenated once, when the module's fields are initialized, so
    ''' DataBase must already hold the file path by then and later changes to DataBase do not reach
    ''' CN.
    ''' </summary>
    Public CN As New OleDb.OleDbConnection("Provider = Microsoft.Jet.OLEDB.4.0;Data Source=" & DataBase)
    ''' <summary>
    ''' nr0 to nr5 keep the row count of the latest query on each source; nr0, nr3 and nr4 are also
    ''' used as the count from which the last row (count minus 1) is read.
    ''' </summary>
    Public nr0, nr1, nr2, nr3, nr4, nr5 As Integer    'número de registros bases datos
    Dim tabla_WBal, insert_WBal, tabla_SSol, insert_SSol, tabla_Moist, insert_Moist, tabla_Salt, insert_Salt, tabla_WBsum, insert_WBsum As String
    Public cnt_a As Long   'contador de registros agrícolas
    ''' <summary>
    ''' a_int receives each case's FID as an Integer, indexed by case number from 0 to Nsim - 1; it
    ''' is re-dimensioned at the start of every batch.
    ''' </summary>
    Public a_int() As Integer 'vector agricolas
    ''' <summary>
    ''' input_table must name the case table before the batch starts; fecha and the two zero
    ''' prefixes are set by ESTABLECER_FECHA.
    ''' </summary>
    Public fecha, input_table, cero_mes, cero_dia As String
    ''' <summary>
    ''' Index 0 is January. Each prefix is joined to a unit suffix to form a column name, so
    ''' Imonth(2) &amp; " / mm" gives "Imar / mm" and Ifmonth(2) &amp; " / Ifannual" gives "Ifmar /
    ''' Ifannual".
    ''' </summary>
    Public Imonth() As String = {"Ijan", "Ifeb", "Imar", "Iapr", "Imay", "Ijun", "Ijul", "Iaug", "Isep", "Ioct", "Inov", "Idec"}
    Public Ifmonth() As String = {"Ifjan", "Iffeb", "Ifmar", "Ifapr", "Ifmay", "Ifjun", "Ifjul", "Ifaug", "Ifsep", "Ifoct", "Ifnov", "Ifdec"}
    ''' <summary>
    ''' Read from a single tree-crop growth row, where each month's Kcb sits in its own column
    ''' rather than in its own row.
    ''' </summary>
    Public Kcbmonth() As String = {"Kcbjan", "Kcbfeb", "Kcbmar", "Kcbapr", "Kcbmay", "Kcbjun", "Kcbjul", "Kcbaug", "Kcbsep", "Kcboct", "Kcbnov", "Kcbdec"}
    ''' <summary>
    ''' The four quarterly percentages are read in this order and divided by 100 into
    ''' fraction_evt(1) to fraction_evt(4).
    ''' </summary>
    Public ETquarter() As String = {"%ET1", "%ET2", "%ET3", "%ET4"}
    ''' <summary>
    ''' col_evt is chosen for each case from ET0_assessment; a value outside 0 to 4 matches no Case,
    ''' so the column chosen for the previous case stays in use.
    ''' </summary>
    Public fila As Integer, col_evt As String

    ''' <summary>
    ''' Runs the whole batch. It stamps and creates the output tables, reads the constants, lists
    ''' the case FIDs, and then for each case loads its inputs, runs the model and inserts its rows.
    ''' A failed read in any input block sets sim_error and ends the loop.
    ''' </summary>
    Public Sub EJECUCION_POR_LOTES_2()

        ' fecha must be set before any CREATE or INSERT text is built, because every output table
        ' name ends with it.
        ESTABLECER_FECHA() 'Fecha Actual (año-mes-día-hora) para acompañar a nombres de tablas de resultados

        ' A State of 0 means Closed; a connection that is already open is reused rather than
        ' opened again.
        If CN.State = 0 Then CN.Open()
        ' The error flag is cleared here, so a failure in an earlier batch does not block this
        ' one.
        sim_error = False

        'Tablas para exportar resultados
        tabla_WBal = "CREATE TABLE Output_WBal_" & fecha & " (FID VARCHAR, [month] INTEGER, [R / mm] FLOAT, [I / mm] FLOAT, [ET0 / mm] FLOAT, [ETc / mm] FLOAT, [ETa / mm] FLOAT, [D / mm] FLOAT, [Dsim / mm] FLOAT)"
        ' Each batch creates a new set of tables, because fecha changes from second to second; the
        ' rows of earlier batches stay in their own tables.
        tabla_SSol = "CREATE TABLE Output_SSol_" & fecha & " ([FID] VARCHAR, [soil solution] CHAR, [factor] FLOAT, [CCE_inc (%)] FLOAT, [Gypsum_inc (%)] FLOAT, [sodium / mM] FLOAT, [potassium / mM] FLOAT, [calcium / mM] FLOAT, [magnesium / mM] FLOAT, [chloride / mM] FLOAT, [nitrate / mM] FLOAT, [sulfate / mM] FLOAT, [alkalinity / mN] FLOAT, [pH] FLOAT, [EC25 / dSm] FLOAT)"
        tabla_Moist = "CREATE TABLE Output_Moist_" & fecha & " ([FID] VARCHAR, [month] INTEGER, [FMmean_%] FLOAT, [FCmean_%] FLOAT, [FMsimdepth_%] FLOAT, [FCsimdepth_%] FLOAT)"
        tabla_Salt = "CREATE TABLE Output_Salt_" & fecha & " ([FID] VARCHAR, [month] INTEGER, [soil solution] CHAR, [sodium / mM] FLOAT, [potassium / mM] FLOAT, [calcium / mM] FLOAT, [magnesium / mM] FLOAT, [chloride / mM] FLOAT, [nitrate / mM] FLOAT, [sulfate / mM] FLOAT, [alkalinity / mN] FLOAT, [pH] FLOAT, [EC25 / dSm] FLOAT)"
        tabla_WBsum = "CREATE TABLE Output_WBsum_" & fecha & " ([FID] VARCHAR, [LF] FLOAT, [R / mm] FLOAT, [I / mm] FLOAT, [ET0 / mm] FLOAT, [ETc / mm] FLOAT, [ETa / mm] FLOAT, [D / mm] FLOAT, [WCgsat] FLOAT, [WCgfc] FLOAT)"
        Dim cmd_WBal As OleDb.OleDbCommand = New OleDb.OleDbCommand(tabla_WBal, CN)
        Dim cmd_SSol As OleDb.OleDbCommand = New OleDb.OleDbCommand(tabla_SSol, CN)
        Dim cmd_Moist As OleDb.OleDbCommand = New OleDb.OleDbCommand(tabla_Moist, CN)
        Dim cmd_Salt As OleDb.OleDbCommand = New OleDb.OleDbCommand(tabla_Salt, CN)
        Dim cmd_WBsum As OleDb.OleDbCommand = New OleDb.OleDbCommand(tabla_WBsum, CN)
        ' These CREATE TABLE statements run outside any Try, so a failure here stops the batch
        ' before any case is read.
        cmd_WBal.ExecuteNonQuery()
        cmd_SSol.ExecuteNonQuery()
        cmd_Moist.ExecuteNonQuery()
        cmd_Salt.ExecuteNonQuery()
        cmd_WBsum.ExecuteNonQuery()

        'Lectura tablas de constantes:
        LECTURA_CONSTANTES()
        ' The constant tables are read once per batch and before the case loop, so every case runs
        ' on the same values in K, ion, parion and ECmed.
        LECTURA_PARAMETROS_ION()
        LECTURA_PARAMETROS_ECUACION_CE()

        'Lectura FIDs de base datos de simulaciones:
        Dim cmd10 As New OleDb.OleDbCommand
        ' Cases run in the order given by ORDER BY FID, and a_int and the progress figure follow
        ' that order.
        cmd10.CommandText = ("SELECT FID FROM " & input_table & " ORDER BY FID")
        cmd10.Connection = CN
        Dim ds11 As New OleDb.OleDbDataAdapter
        ds11.SelectCommand = cmd10
        Dim valor1 As New DataSet
        Dim tabla1 As New DataTable
        ds11.Fill(valor1)
        tabla1 = valor1.Tables(0)
        ' When the table has no rows, Nsim is 0, a_int becomes an empty array (0 To -1) and the
        ' loop body never runs, so the batch creates empty output tables only.
        Nsim = tabla1.Rows.Count

        ReDim a_int(0 To Nsim - 1)

        'Establecimiento de las simulaciones a realizar en el lote

        For sim = 0 To Nsim - 1
            ' Once any Catch below sets sim_error, the loop leaves before this case runs the model
            ' or writes a row, and every later case is skipped.
            If Not sim_error Then
                ' CInt runs outside any Try, so an FID that cannot be turned into an integer stops
                ' the batch with an exception.
                a_int(sim) = CInt(tabla1.Rows(sim).Item("FID"))

                Dim cmd As New OleDb.OleDbCommand
                ' The FID is put between quotes and compared as text, and only the last matching
                ' row is used on the next line.
                cmd.CommandText = ("SELECT FID, Climate_id, Soil_id, Water_id, Irrigat_id, Crop_id, [sim_depth / cm], [devap / cm], [layers], [pedotransfer], [ET0 assessment], [Mean field moisture], [Mean field capacity], [Mean saturation], [Drainage], [Point field capacity], [Point saturation] FROM " & input_table & " WHERE FID = '" & a_int(sim) & "' ORDER BY FID")
                cmd.Connection = CN
                Dim ds1 As New OleDb.OleDbDataAdapter
                ds1.SelectCommand = cmd
                Dim valor As New DataSet
                Dim tabla As New DataTable
                ds1.Fill(valor)
                tabla = valor.Tables(0)

                'LECTURA BASE DE DATOS DISPONIBLES:
                nr0 = tabla.Rows.Count : code.sim = tabla.Rows(nr0 - 1).Item("FID") : code.clim = tabla.Rows(nr0 - 1).Item("Climate_id") : code.soil = tabla.Rows(nr0 - 1).Item("Soil_id") : code.water = tabla.Rows(nr0 - 1).Item("Water_id") : code.irrig = tabla.Rows(nr0 - 1).Item("Irrigat_id") : code.crop = tabla.Rows(nr0 - 1).Item("Crop_id") : prof_factor_cc = tabla.Rows(nr0 - 1).Item("sim_depth / cm") : prof_evap = tabla.Rows(nr0 - 1).Item("devap / cm") : capas_disc = tabla.Rows(nr0 - 1).Item("layers") : pedotransfer = tabla.Rows(nr0 - 1).Item("pedotransfer") : ET0_assessment = tabla.Rows(nr0 - 1).Item("ET0 assessment")
                ' The six solution flags are cleared for each case first; otherwise a flag set by
                ' the previous case would carry over into this one.
                For i = 1 To 6 : solmodel(i) = False : Next
                'Si solmodel(i)=true, el modelo lleva a cabo el cálculo de la concentración salina (mM) de T_g en equilibrio con la humedad de campo. ANALITICA_AGUA_X_FACTOR()
                If tabla.Rows(nr0 - 1).Item("Mean field moisture") = 1 Then solmodel(1) = True
                If tabla.Rows(nr0 - 1).Item("Mean field capacity") = 1 Then solmodel(2) = True
                If tabla.Rows(nr0 - 1).Item("Mean saturation") = 1 Then solmodel(3) = True
                If tabla.Rows(nr0 - 1).Item("Drainage") = 1 Then solmodel(4) = True
                If tabla.Rows(nr0 - 1).Item("Point field capacity") = 1 Then solmodel(5) = True
                If tabla.Rows(nr0 - 1).Item("Point saturation") = 1 Then solmodel(6) = True
                'tipo de cultivos para ajustar evt del suelo:
                If code.crop >= 100 Then crop_type = 0 'cultivo herbáceo
                If code.crop < 100 Then crop_type = 1 'árboles

                'DATOS DEL SUELO: prof, PED, ARC, ARE, cce, mo, yeso, log_pCO2, H_vpm, H_vcc, Dap, H_gsat,
                Try 'si falta información en la base de datos salta el error!
                    Dim cmd3 As New OleDb.OleDbCommand
                    ' The layers come in layer_id order, and that order decides which layer is 1,
                    ' 2 and so on; only the bottom depth of each layer is kept, while top and silt
                    ' are selected but never read.
                    cmd3.CommandText = "SELECT [Soil_id], layer_id, [top / cm], [bottom / cm], [sand (%)], [silt (%)], [clay (%)], [WCgsat], [WCvfc], [WCvwp], [bdfc], [stones (%)], [CCE (%)], [SOM (%)], [Gypsum (%)], [log pCO2] FROM [Batch_Soil] WHERE Soil_id = " & code.soil & " ORDER BY layer_id"
                    cmd3.Connection = CN
                    Dim ds3 As New OleDb.OleDbDataAdapter
                    ds3.SelectCommand = cmd3
                    Dim valor3 As New DataSet
                    Dim tabla3 As New DataTable
                    ds3.Fill(valor3)
                    tabla3 = valor3.Tables(0)

                    ' Layers are stored from index 1 and index 0 is left at its default. With 3
                    ' soil rows the arrays run 0 To 3, and rows 0 to 2 fill indexes 1 to 3.
                    nr1 = tabla3.Rows.Count : Mmuestras = nr1
                    ReDim profmuestra(0 To Mmuestras), PedM(0 To Mmuestras), ArcM(0 To Mmuestras), AreM(0 To Mmuestras), cceM(0 To Mmuestras), moM(0 To Mmuestras), yesoM(0 To Mmuestras), log_pCO2M(0 To Mmuestras), HvpmM(0 To Mmuestras), HvccM(0 To Mmuestras), dapccM(0 To Mmuestras), HgsatM(0 To Mmuestras)
                    For jj = 0 To Mmuestras - 1
                        ' CShort rounds the bottom depth to a whole number of centimetres, with
                        ' halves going to the even value, so 30.5 becomes 30 and 31.5 becomes 32.
                        profmuestra(jj + 1) = CShort(NullToZero(tabla3.Rows(jj).Item("bottom / cm")))
                        ArcM(jj + 1) = NullToZero(tabla3.Rows(jj).Item("clay (%)"))
                        AreM(jj + 1) = NullToZero(tabla3.Rows(jj).Item("sand (%)"))
                        HgsatM(jj + 1) = NullToZero(tabla3.Rows(jj).Item("WCgsat"))
                        HvccM(jj + 1) = NullToZero(tabla3.Rows(jj).Item("WCvfc"))
                        HvpmM(jj + 1) = NullToZero(tabla3.Rows(jj).Item("WCvwp"))
                        dapccM(jj + 1) = NullToZero(tabla3.Rows(jj).Item("bdfc"))
                        PedM(jj + 1) = NullToZero(tabla3.Rows(jj).Item("stones (%)"))
                        cceM(jj + 1) = NullToZero(tabla3.Rows(jj).Item("CCE (%)"))
                        moM(jj + 1) = NullToZero(tabla3.Rows(jj).Item("SOM (%)"))
                        yesoM(jj + 1) = NullToZero(tabla3.Rows(jj).Item("Gypsum (%)"))
                        log_pCO2M(jj + 1) = NullToZero(tabla3.Rows(jj).Item("log pCO2"))
                    Next
                Catch 'excepcion por si se vacía la tabla:
                    ' After the two messages, the later input blocks for this case still run and
                    ' may show messages of their own; the model only stops at the check after the
                    ' water-quality block.
                    MsgBox("Missed soil data", MsgBoxStyle.Exclamation, "SALTIRSOIL_M")
                    MsgBox(Err.Description, vbInformation, "SALTIRSOIL_M")
                    sim_error = True
                End Try

                'DATOS DE CLIMA MENSUAL: Rf_mensual, R, ET0
                Try
                    Dim cmd4 As New OleDb.OleDbCommand
                    ' Exactly the first 12 rows by month are read into months 1 to 12. Fewer than
                    ' 12 rows makes Rows(jj) throw, which the Catch below reports as missing
                    ' climate data.
                    cmd4.CommandText = "SELECT month, Climate_id, [R / mm], [Rf / day], [ET0(DD) / mm], [ET0(PM) / mm], [ET0(Ha) / mm], [ET0(BC) / mm], [ET0(Th) / mm] FROM [Batch_Clim] WHERE Climate_id = " & code.clim & " ORDER BY month"
                    cmd4.Connection = CN
                    Dim ds4 As New OleDb.OleDbDataAdapter
                    ds4.SelectCommand = cmd4
                    Dim valor4 As New DataSet
                    Dim tabla4 As New DataTable
                    ds4.Fill(valor4)
                    tabla4 = valor4.Tables(0)
                    nr2 = tabla4.Rows.Count
                    ' The arrays are sized 0 To 12 so that the month number is the index; index 0
                    ' is unused.
                    ReDim clima.lluvia(0 To 12), clima.evt0(0 To 12), clima.frell(0 To 12)
                    'ET0_assessment: 0=THORNTHWAITE 1=PENMAN-MONTEITH 2=HARGREAVES-SAMANI 3=BLANEY-CRIDDLE 4=DE DONKER
                    Select Case ET0_assessment
                        Case 0
                            col_evt = "ET0(Th) / mm"
                        Case 1
                            col_evt = "ET0(PM) / mm"
                        Case 2
                            col_evt = "ET0(Ha) / mm"
                        Case 3
                            col_evt = "ET0(BC) / mm"
                        Case 4
                            col_evt = "ET0(DD) / mm"
                    End Select
                    ' Row position, not the month value, decides the month: the row at position jj
                    ' is stored as month jj + 1.
                    For jj = 0 To 11
                        clima.lluvia(jj + 1) = NullToZero(tabla4.Rows(jj).Item("R / mm"))
                        clima.frell(jj + 1) = NullToZero(tabla4.Rows(jj).Item("Rf / day"))
                        clima.evt0(jj + 1) = NullToZero(tabla4.Rows(jj).Item(col_evt))
                    Next
                    'CLIMA DIARIO FALSO: R (diaria) y FRELL / EVT0 (diaria)
                    EVT0_DIARIA_MENS_EXTERNO()
                Catch 'excepcion por si se vacía la tabla:
                    MsgBox("Missed climate data", MsgBoxStyle.Exclamation, "SALTIRSOIL_M")
                    MsgBox(Err.Description, vbInformation, "SALTIRSOIL_M")
                    sim_error = True
                End Try

                'DATOS DE CULTIVO Y RIEGO: ANUAL/MENS, ANUAL, Kcb = Kcb(media), rd, AS, Vol_R, Frer_R, 
                If crop_type = 0 Then
                    ' Annual crops need 12 growth rows, one per month, read by position in month
                    ' order; with fewer rows the reads throw and are reported as missing crop or
                    ' irrigation data.
                    Try
                        Dim cmd5 As New OleDb.OleDbCommand
                        cmd5.CommandText = "SELECT month, Crop_id, Kcb, [rd / cm], shaded_area FROM [Batch_Annual_Crops_Growth] WHERE Crop_id = " & code.crop & " ORDER BY month"
                        cmd5.Connection = CN
                        Dim ds5 As New OleDb.OleDbDataAdapter
                        ds5.SelectCommand = cmd5
                        Dim valor5 As New DataSet
                        Dim tabla5 As New DataTable
                        ds5.Fill(valor5)
                        tabla5 = valor5.Tables(0)
                        ' nr3 is counted but not used for annual crops, because all 12 rows are
                        ' read by position.
                        nr3 = tabla5.Rows.Count
                        For jj = 0 To 11
                            Kcb(jj + 1) = NullToZero(tabla5.Rows(jj).Item("Kcb"))
                            prof(jj + 1) = NullToZero(tabla5.Rows(jj).Item("rd / cm"))
                            ASom(jj + 1) = NullToZero(tabla5.Rows(jj).Item("shaded_area"))
                        Next

                        Dim cmd6 As New OleDb.OleDbCommand
                        ' Annual irrigation keeps monthly volumes and frequencies as columns of
                        ' one row, and only Rows(0) is read.
                        cmd6.CommandText = "SELECT Irrigat_id, [Ijan / mm], [Ifeb / mm], [Imar / mm], [Iapr / mm], [Imay / mm], [Ijun / mm], [Ijul / mm], [Iaug / mm], [Isep / mm], [Ioct / mm], [Inov / mm], [Idec / mm], [Ifjan / day], [Iffeb / day], [Ifmar / day], [Ifapr / day], [Ifmay / day], [Ifjun / day], [Ifjul / day], [Ifaug / day], [Ifsep / day], [Ifoct / day], [Ifnov / day], [Ifdec / day], wetted_soil, [%ET1], [%ET2], [%ET3], [%ET4] FROM [Batch_Annual_Crops_Irrigat] WHERE Irrigat_id = " & code.irrig & " ORDER BY Irrigat_id"
                        cmd6.Connection = CN
                        Dim ds6 As New OleDb.OleDbDataAdapter
                        ds6.SelectCommand = cmd6
                        Dim valor6 As New DataSet
                        Dim tabla6 As New DataTable
                        ds6.Fill(valor6)
                        tabla6 = valor6.Tables(0)
                        nr4 = tabla6.Rows.Count
                        ' The irrigation arrays are re-created for each case, so months from the
                        ' previous case cannot remain in them.
                        ReDim riego.vol(0 To 12), riego.frer(0 To 12)
                        For jj = 0 To 11
                            ' For jj = 0 the column names are "Ijan / mm" and "Ifjan / day".
                            riego.vol(jj + 1) = NullToZero(tabla6.Rows(0)(Imonth(jj) & " / mm"))
                            riego.frer(jj + 1) = NullToZero(tabla6.Rows(0)(Ifmonth(jj) & " / day"))
                        Next
                        riego.fw = NullToZero(tabla6.Rows(0).Item("wetted_soil"))

                        ' Percentages become fractions: 25 in [%ET1] gives fraction_evt(1) = 0.25.
                        For jj = 1 To 4 : fraction_evt(jj) = NullToZero(tabla6.Rows(0).Item(ETquarter(jj - 1))) / 100 : Next
                    Catch 'excepcion por si se vacía la tabla:
                        MsgBox("Missed crop or irrigation data", MsgBoxStyle.Exclamation, "SALTIRSOIL_M")
                        MsgBox(Err.Description, vbInformation, "SALTIRSOIL_M")
                        sim_error = True
                    End Try
                End If
                If crop_type = 1 Then 'árboles
                    ' Tree crops keep all twelve Kcb values and the root depth on one row per
                    ' crop, and the last returned row is used.
                    Try
                        Dim cmd5 As New OleDb.OleDbCommand
                        cmd5.CommandText = "SELECT Crop_id, [rd / cm], Kcbjan, Kcbfeb, Kcbmar, Kcbapr, Kcbmay, Kcbjun, Kcbjul, Kcbaug, Kcbsep, Kcboct, Kcbnov, Kcbdec, Shaded_Area_fraction FROM [Batch_Tree_Crops_Growth] WHERE Crop_id = " & code.crop & " ORDER BY Crop_id"
                        cmd5.Connection = CN
                        Dim ds5 As New OleDb.OleDbDataAdapter
                        ds5.SelectCommand = cmd5
                        Dim valor5 As New DataSet
                        Dim tabla5 As New DataTable
                        ds5.Fill(valor5)
                        tabla5 = valor5.Tables(0)
                        nr3 = tabla5.Rows.Count
                        For jj = 0 To 11
                            Kcb(jj + 1) = NullToZero(tabla5.Rows(nr3 - 1)(Kcbmonth(jj)))
                        Next
                        prof_raiz_max = NullToZero(tabla5.Rows(nr3 - 1).Item("rd / cm"))
                        'AS_suelo ahora es simulada:
                        AS_suelo = NullToZero(tabla5.Rows(nr3 - 1).Item("Shaded_Area_fraction"))
                        'COEF_MAX(): Calcula los valores máximos de Kcb (Kcbmax) en cultivos leñosos.
                        'PROF_RAIZ_MENS(): Calcula la profundidad radicular (Prr_m) mensual en cm.
                        'AREA_SOMBREADA_MENS(): Calcula la fracción de área sombreada.
                        COEF_MAX()
                        ' These three routines run only for tree crops, once Kcb, prof_raiz_max
                        ' and AS_suelo hold this crop's values, and before the irrigation row is
                        ' read.
                        PROF_RAIZ_MENS()
                        AREA_SOMBREADA_MENS()

                        Dim cmd6 As New OleDb.OleDbCommand
                        cmd6.CommandText = "SELECT Irrigat_id, [Iannual / mm], [Ijan / Iannual], [Ifeb / Iannual], [Imar / Iannual], [Iapr / Iannual], [Imay / Iannual], [Ijun / Iannual], [Ijul / Iannual], [Iaug / Iannual], [Isep / Iannual], [Ioct / Iannual], [Inov / Iannual], [Idec / Iannual], [Ifannual / day], [Ifjan / Ifannual], [Iffeb / Ifannual], [Ifmar / Ifannual], [Ifapr / Ifannual], [Ifmay / Ifannual], [Ifjun / Ifannual], [Ifjul / Ifannual], [Ifaug / Ifannual], [Ifsep / Ifannual], [Ifoct / Ifannual], [Ifnov / Ifannual], [Ifdec / Ifannual], wetted_soil, [%ET1], [%ET2], [%ET3], [%ET4] FROM [Batch_Tree_Crops_Irrigat] WHERE Irrigat_id = " & code.irrig & " ORDER BY Irrigat_id"
                        cmd6.Connection = CN
                        Dim ds6 As New OleDb.OleDbDataAdapter
                        ds6.SelectCommand = cmd6
                        Dim valor6 As New DataSet
                        Dim tabla6 As New DataTable
                        ds6.Fill(valor6)
                        tabla6 = valor6.Tables(0)
                        nr4 = tabla6.Rows.Count
                        ReDim riego.vol(0 To 12), riego.frer(0 To 12)
                        For jj = 0 To 11
                            ' A month's amount is the annual total times that month's share: 600
                            ' mm × 0.1 gives 60 mm. Frequencies work the same way, so 20 × 0.05
                            ' gives 1.
                            riego.vol(jj + 1) = NullToZero(tabla6.Rows(nr4 - 1).Item("Iannual / mm")) * NullToZero(tabla6.Rows(nr4 - 1)(Imonth(jj) & " / Iannual"))
                            riego.frer(jj + 1) = NullToZero(tabla6.Rows(nr4 - 1).Item("Ifannual / day")) * NullToZero(tabla6.Rows(nr4 - 1)(Ifmonth(jj) & " / Ifannual"))
                        Next
                        riego.fw = NullToZero(tabla6.Rows(0).Item("wetted_soil"))

                        For jj = 1 To 4 : fraction_evt(jj) = NullToZero(tabla6.Rows(0).Item(ETquarter(jj - 1))) / 100 : Next
                    Catch 'excepcion por si se vacía la tabla:
                        MsgBox("Missed crop or irrigation data", MsgBoxStyle.Exclamation, "SALTIRSOIL_M")
                        MsgBox(Err.Description, vbInformation, "SALTIRSOIL_M")
                        sim_error = True
                    End Try
                End If
                'DATOS DE calidad del agua de riego:
                Try
                    Dim cmd5 As New OleDb.OleDbCommand
                    ' Water quality needs 12 monthly rows in month order; fewer rows make the
                    ' reads throw, which the Catch reports as missing water quality data.
                    cmd5.CommandText = "SELECT month, Water_id, [sodium / mM], [potassium / mM], [calcium / mM], [magnesium / mM], [chloride / mM], [nitrate / mM], [sulfate / mM], [alkalinity / mN] FROM [Batch_Wat] WHERE Water_id = " & code.water & " ORDER BY month"
                    cmd5.Connection = CN
                    Dim ds5 As New OleDb.OleDbDataAdapter
                    ds5.SelectCommand = cmd5
                    Dim valor5 As New DataSet
                    Dim tabla5 As New DataTable
                    ds5.Fill(valor5)
                    tabla5 = valor5.Tables(0)
                    nr5 = tabla5.Rows.Count
                    ' The order of these names fixes the ion mapping below: jj = 3 takes ionstr(0)
                    ' (sodium) and jj = 9 takes ionstr(6) (sulfate).
                    Dim ionstr As String() = {"sodium / mM", "potassium / mM", "calcium / mM", "magnesium / mM", "chloride / mM", "nitrate / mM", "sulfate / mM", "alkalinity / mN"}
                    For ii = 0 To 11
                        For jj = 3 To 9
                            CTmens(ii + 1, jj) = NullToZero(tabla5.Rows(ii).Item(ionstr(jj - 3)))
                        Next
                        ' Alkalinity, ionstr(7), goes to its own monthly array rather than to
                        ' CTmens.
                        alcmens(ii + 1) = NullToZero(tabla5.Rows(ii).Item(ionstr(7)))
                    Next
                Catch 'excepcion por si se vacía la tabla:
                    MsgBox("Missed water quality data", MsgBoxStyle.Exclamation, "SALTIRSOIL_M")
                    MsgBox(Err.Description, vbInformation, "SALTIRSOIL_M")
                    sim_error = True
                End Try
                If sim_error Then Exit For

                ' No arguments are passed to these routines; each works on the module-level and
                ' shared state filled above, so the order of the calls is the only link between
                ' them.
                MACHEPS()
                DATOS_SUELO()
                EVT_MENSUAL() 'el modelo permite simular anualmente o mensualmente
                PROF_DISCRETIZAR()
                CAPAS_RAIZ_MENS()
                PROP_FISICAS()
                CRTL_BALANCE_HIDRICO()
                ANALITICA_AGUA_ANUAL()
                VOLAGUA_CAPAS()
                FACTOR_CONC_AGUA_RIEGO()
                BALANCE_SAL()
                HUMEDAD_DE_CAMPO()
                'salida:
                FACTOR_CONC()
                PCO2_PROMEDIO()

                'Construir una matriz con los resultados para exportar con un insert para agilizar el proceso:
                ReDim Csol.med(0 To 10, 0 To 6), Csol.mens(0 To 12, 0 To 10, 0 To 6)
                ' Only the solutions flagged in solmodel are computed. Rows for unflagged
                ' solutions stay at zero and are never inserted.
                For sol = 1 To 6
                    If solmodel(sol) Then
                        'Salida anual:
                        ANALITICA_AGUA_X_FACTOR() : PRESION_PARCIAL_CO2() : MODQUIM()
                        ' ion(3) to ion(9) go to columns 1 to 7 through jj - 2, scaled by 1000 for
                        ' the "/ mM" columns, so a Ctotal of 0.0125 is stored as 12.5.
                        For jj = 3 To 9
                            Csol.med(jj - 2, sol) = 1000 * ion(jj).Ctotal
                        Next
                        ' Alkalinity is scaled by 1000 like the ions; pH and EC25 are stored as
                        ' computed.
                        Csol.med(8, sol) = 1000 * Alk : Csol.med(9, sol) = pH : Csol.med(10, sol) = ECmed.valor
                        ' The gypsum and carbonate amounts found for this solution are kept at
                        ' index 1. Their change from index 0 is what the SSol row writes as
                        ' Gypsum_inc and CCE_inc.
                        yeso_anual(1, sol) = 0.1 * CaSO4s * Hg_sol_sim * Myeso
                        cce_anual(1, sol) = 0.1 * CaCO3s * Hg_sol_sim * Mcalc
                        Dyeso_anual(sol) = yeso_anual(1, sol) - yeso_anual(0, sol)
                        Dcce_anual(sol) = cce_anual(1, sol) - cce_anual(0, sol)

                        'Salida mensual:
                        For mes = 1 To 12
                            'TRATAMIENTO ESTACION AGRICOLA:
                            ANALITICA_AGUA_X_FACTOR_MENSUAL_ION(mes) : MODQUIM()
                            ' Each month repeats the ion, alkalinity, pH and EC capture, after the
                            ' monthly water analysis and chemistry for that month.
                            For jj = 3 To 9
                                Csol.mens(mes, jj - 2, sol) = 1000 * ion(jj).Ctotal
                            Next
                            Csol.mens(mes, 8, sol) = 1000 * Alk : Csol.mens(mes, 9, sol) = pH : Csol.mens(mes, 10, sol) = ECmed.valor
                            'Exportador de resultados:
                            yeso_mensual(mes, sol) = 0.1 * CaSO4s * Hg_sol_sim * Myeso
                        Next 'meses
                    End If
                Next 'soluciones

                'INSERCIONES DE RESULTADOS EN BASE DE DATOS:
                Dim nombre_sol() As String = {"mean field moisture", "mean field capacity", "mean saturation", "drainage", "point field capacity", "point saturation"}

                'Inserción de resultados anuales de concentraciones de la solución del suelo:
                For sol = 1 To 6
                    If solmodel(sol) Then
                        ' nombre_sol is zero-based while sol starts at 1, hence sol - 1. Each
                        ' value is concatenated into the SQL text between quotes.
                        insert_SSol = "INSERT INTO Output_SSol_" & fecha & " (FID, " & "[soil solution], [factor], " & "[CCE_inc (%)], [Gypsum_inc (%)], " & "[sodium / mM], [potassium / mM], [calcium / mM], [magnesium / mM], [chloride / mM], " & "[nitrate / mM], [sulfate / mM], [alkalinity / mN], [pH], [EC25 / dSm]) " & "VALUES('" & code.sim & "', " & "'" & nombre_sol(sol - 1) & "','" & factorconc(sol) & "', " & "'" & Dcce_anual(sol) & "','" & Dyeso_anual(sol) & "', " & "'" & Csol.med(1, sol) & "','" & Csol.med(2, sol) & "','" & Csol.med(3, sol) & "', " & "'" & Csol.med(4, sol) & "','" & Csol.med(5, sol) & "','" & Csol.med(6, sol) & "', " & "'" & Csol.med(7, sol) & "','" & Csol.med(8, sol) & "','" & Csol.med(9, sol) & "', " & "'" & Csol.med(10, sol) & "')"
                        Dim cmd11 As OleDb.OleDbCommand = New OleDb.OleDbCommand(insert_SSol, CN)
                        cmd11.ExecuteNonQuery()
                    End If
                Next

                'Inserción de los resultados del balance hídrico mensual de cada simulación
                For jj = 0 To 11
                    ' Twelve rows per case. D is drainage at layer capas_disc and Dsim at layer
                    ' capas_factor_cc, while the ET0 column reads the evt0 array rather than
                    ' clima.evt0.
                    insert_WBal = "INSERT INTO Output_WBal_" & fecha & " (FID, [month], [R / mm], [I / mm], [ET0 / mm], [ETc / mm], [ETa / mm], [D / mm], [Dsim / mm]) VALUES('" & code.sim & "', '" & jj + 1 & "', '" & clima.lluvia(jj + 1) & "', '" & riego.vol(jj + 1) & "','" & evt0(jj + 1) & "', '" & evtcultivo(jj + 1) & "', '" & evtr_mensual(jj + 1) & "','" & drenaje(jj + 1, capas_disc) & "','" & drenaje(jj + 1, capas_factor_cc) & "')"
                    Dim cmd11 As OleDb.OleDbCommand = New OleDb.OleDbCommand(insert_WBal, CN)
                    cmd11.ExecuteNonQuery()
                Next

                'Inserción de resultados anuales de los balances hídricos anual de cada simulación
                insert_WBsum = "INSERT INTO Output_WBsum_" & fecha & " ([FID], [LF], [R / mm], [I / mm], [ET0 / mm], [ETc / mm], [ETa / mm], [D / mm], [WCgsat], [WCgfc]) VALUES('" & code.sim & "', '" & LF & "', '" & clima.lluvia_anual & "', '" & riego.vol_anual & "', '" & clima.evt0_anual & "','" & evtc_anual & "','" & evtr_anual & "', '" & drenaje_anual(capas_disc) & "', '" & 100 * Hgsaturacion & "', '" & 100 * Hgcap_camp & "')"
                ' One summary row per case. The two water contents are scaled by 100, so 0.42 is
                ' written as 42.
                Dim cmd12 As OleDb.OleDbCommand = New OleDb.OleDbCommand(insert_WBsum, CN)
                cmd12.ExecuteNonQuery()

                'Inserción de los resultados del contenido de la humedad edáfica
                For mes = 1 To 12
                    ' One row per month. Fractions are written as percentages, and the
                    ' field-capacity column repeats the same value for every month.
                    insert_Moist = "INSERT INTO Output_Moist_" & fecha & " ([FID], [month], [FMmean_%], [FCmean_%], [FMsimdepth_%], [FCsimdepth_%]) VALUES('" & code.sim & "', '" & mes & "', '" & 100 * Hvshc_mens(mes) & "', '" & 100 * Hvcap_camp & "', '" & 100 * Hvshc(mes, capas_factor_cc) & "', '" & 100 * suelo.Hvcc(capas_factor_cc) & "')"
                    Dim cmd14 As OleDb.OleDbCommand = New OleDb.OleDbCommand(insert_Moist, CN)
                    cmd14.ExecuteNonQuery()
                Next

                'Inserción de los resultados de la evolución mensual de la concentración en cada ion de la solución del suelo:
                For sol = 1 To 6
                    If solmodel(sol) Then
                        ' Twelve monthly rows are written for each flagged solution, so a case
                        ' with 2 flags adds 24 rows here.
                        For mes = 1 To 12
                            insert_Salt = "INSERT INTO Output_Salt_" & fecha & " ([FID], [month], [soil solution], [sodium / mM], [potassium / mM], " & "[calcium / mM], [magnesium / mM], [chloride / mM], [nitrate / mM], [sulfate / mM], " & "[alkalinity / mN], [pH], [EC25 / dSm]) VALUES('" & code.sim & "', '" & mes & "', '" & nombre_sol(sol - 1) & "', " & "'" & Csol.mens(mes, 1, sol) & "','" & Csol.mens(mes, 2, sol) & "','" & Csol.mens(mes, 3, sol) & "', " & "'" & Csol.mens(mes, 4, sol) & "','" & Csol.mens(mes, 5, sol) & "','" & Csol.mens(mes, 6, sol) & "', " & "'" & Csol.mens(mes, 7, sol) & "','" & Csol.mens(mes, 8, sol) & "','" & Csol.mens(mes, 9, sol) & "', " & "'" & Csol.mens(mes, 10, sol) & "')"
                            Dim cmd15 As OleDb.OleDbCommand = New OleDb.OleDbCommand(insert_Salt, CN)
                            cmd15.ExecuteNonQuery()
                        Next
                    End If
                Next

                ' Progress is computed from sim before it moves on, and Math.Round sends halves to
                ' the even value. With Nsim = 8, the case sim = 1 gives 12.5, which shows as 12.
                Pct = Math.Round((100 * sim) / Nsim, 0)
                ACTUALIZAR_PROGRESO(Pct)
            Else
                Exit For
            End If
        Next

        ' Reached both after the last case and after an early exit through sim_error, so the form
        ' and the connection close in either case.
        Form11.Close()
        CN.Close()

    End Sub
    ''' <summary>
    ''' Builds the stamp as year_MM_DD_HHmmss; month 3 is written as 03, while day 12 stays as 12.
    ''' </summary>
    Public Sub ESTABLECER_FECHA()
        'ESTABLECE UNA FECHA PARA CONTROLAR EL NOMBRE DE LAS TABLAS DE RESULTADOS

        Dim mes, dia As Integer
        mes = DateTime.Now.Month
        ' A single leading zero is added to values below 10, so every month and day takes two
        ' digits.
        If mes < 10 Then
            cero_mes = "0"
        ElseIf mes >= 10 Then
            cero_mes = ""
        End If
        dia = DateTime.Now.Day
        If dia < 10 Then
            cero_dia = "0"
        ElseIf dia >= 10 Then
            cero_dia = ""
        End If
        ' The time follows as hours, minutes and seconds in digits (14:05:09 gives 140509), so
        ' every output table name is a plain name whatever the culture.
        fecha = DateTime.Now.Year.ToString & "_" & cero_mes & DateTime.Now.Month.ToString & "_" & cero_dia & DateTime.Now.Day.ToString & "_" & DateTime.Now.ToString("HHmmss")

    End Sub
    ''' <summary>
    ''' Resets the monthly irrigation, Kcb, root depth and shaded area, the wetted fraction and the
    ''' quarterly fractions to zero. Ions 3 to 9 and alkalinity are set to 0.00001 rather than 0. It
    ''' does not ReDim, so riego.vol and riego.frer must already reach index 12.
    ''' </summary>
    Public Sub DATOS_AREA_SIN_RIEGO()
        For ii = 1 To 12
            riego.vol(ii) = 0.0# : riego.frer(ii) = 0.0# : Kcb(ii) = 0.0# : prof(ii) = 0.0# : ASom(ii) = 0.0#
            For jj = 3 To 9
                CTmens(ii, jj) = 0.00001
            Next
            alcmens(ii) = 0.00001
        Next
        riego.fw = 0.0#
        For ii = 1 To 4 : fraction_evt(ii) = 0.0# : Next
    End Sub
    ''' <summary>
    ''' Fills K(1) to K(30) by position, with the Nth row in Const_id order going to K(N). The table
    ''' must have at least 30 rows, or Rows(i - 1) throws outside any Try.
    ''' </summary>
    Public Sub LECTURA_CONSTANTES()
        'TABLA: [Thermo_Constants]: Const_id, log_K_termo
        Dim cmd13 As New OleDb.OleDbCommand
        cmd13.CommandText = "SELECT Const_id, log_K_termo FROM [Thermo_Constants] ORDER BY Const_id"
        cmd13.Connection = CN
        Dim ds13 As New OleDb.OleDbDataAdapter
        ds13.SelectCommand = cmd13
        Dim valor13 As New DataSet
        Dim tabla13 As New DataTable
        ds13.Fill(valor13)
        tabla13 = valor13.Tables(0)
        ' No NullToZero is used here, so a null log_K_termo cell makes the assignment throw and
        ' stops the batch.
        For i = 1 To 30 : K(i).logKtermo = tabla13.Rows(i - 1).Item("log_K_termo") : Next
    End Sub
    ''' <summary>
    ''' The first 12 rows in Ion_id order fill ion(1) to ion(12), and rows 13 to 24 fill parion(1)
    ''' to parion(12); for example, parion(1) takes row index 12. At least 24 rows are needed.
    ''' </summary>
    Public Sub LECTURA_PARAMETROS_ION()
        'TABLA: [Ion_Parameters] : Ion_id, charge, conduct
        Dim cmd14 As New OleDb.OleDbCommand
        cmd14.CommandText = "SELECT Ion_id, charge, conduct FROM [Ion_Parameters] ORDER BY Ion_id"
        cmd14.Connection = CN
        Dim ds14 As New OleDb.OleDbDataAdapter
        ds14.SelectCommand = cmd14
        Dim valor14 As New DataSet
        Dim tabla14 As New DataTable
        ds14.Fill(valor14)
        tabla14 = valor14.Tables(0)
        For i = 1 To 12 : ion(i).carga = tabla14.Rows(i - 1).Item("charge") : ion(i).conductividad = tabla14.Rows(i - 1).Item("conduct") : Next
        For i = 1 To 12 : parion(i).carga = tabla14.Rows(i + 11).Item("charge") : parion(i).conductividad = tabla14.Rows(i + 11).Item("conduct") : Next 'conductividad equivalente
    End Sub
    ''' <summary>
    ''' Only the first two rows in Coeff_id order are used: row 0 becomes ECmed.especifica and row 1
    ''' becomes ECmed.incremento.
    ''' </summary>
    Public Sub LECTURA_PARAMETROS_ECUACION_CE()
        'parámetros utilizados para el ajuste de la ecuación de la conductividad eléctrica dS/m
        Dim cmd15 As New OleDb.OleDbCommand
        cmd15.CommandText = "SELECT Coeff_id, value FROM [Coeff_EC_Equation] ORDER BY Coeff_id"
        cmd15.Connection = CN
        Dim ds15 As New OleDb.OleDbDataAdapter
        ds15.SelectCommand = cmd15
        Dim valor15 As New DataSet
        Dim tabla15 As New DataTable
        ds15.Fill(valor15)
        tabla15 = valor15.Tables(0)
        ECmed.especifica = tabla15.Rows(0).Item("value") : ECmed.incremento = tabla15.Rows(1).Item("value")
    End Sub
    ''' <summary>
    ''' The bar value is ten times the rounded percentage, so 37% sets 370. At exactly 100 only the
    ''' label changes, to show "finishing". Pct is passed ByRef but never changed.
    ''' </summary>
    Public Sub ACTUALIZAR_PROGRESO(ByRef Pct As Double)
        With Form11
            If Pct <> 100 Then
                .Label1.Text = Math.Round(Pct, 0) & "%"
                .ProgressBar1.Value = Math.Round(10 * Math.Round(Pct, 0))
            Else
                .Label1.Text = Math.Round(Pct, 0) & "% finishing"
            End If
            ' Refresh repaints the form at once, so the label and bar change while the batch loop
            ' is still running.
            .Refresh()
        End With
    End Sub
    Function NullToZero(ByVal oValue As Object) As Double
        If Not IsNothing(oValue) AndAlso Convert.IsDBNull(oValue) = False Then
            If IsNumeric(oValue) _
               Then Return Convert.ToDouble(oValue)
        End If

        Return 0
    End Function

End Module
