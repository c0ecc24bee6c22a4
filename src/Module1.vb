' Module-level state and routines for a monthly soil water and salt balance run over stacked soil
' layers. CRTL_BALANCE_HIDRICO totals the annual inputs and then repeats the layer water balance.
' On each pass it lowers crop evapotranspiration by a stress factor derived from the stored water,
' until annual actual evapotranspiration settles. BALANCE_SAL then combines the resulting drainage
' and water volumes with the month-to-month ratios from FACTOR_CONC_AGUA_RIEGO into concentration
' factors per layer and per month. The routines exchange results only through these public arrays
' and share loop counters (i, ii, Module3.mes, Module5.capa), so each one relies on the earlier
' ones having filled its inputs.
Imports Microsoft.VisualBasic.Compatibility.VB6

Module Module1
    Public idioma As Short
    Public input_error As Boolean
    ''' <summary>
    ''' Both arrays stay Nothing on a new instance until Initialize is called; med has upper bounds
    ''' (10, 6) and mens adds a month dimension, (12, 10, 6).
    ''' </summary>
    Public Structure composicion
        <VBFixedArray(10, 6)> Public med(,) As Double
        Public mens(,,) As Double
        Public Sub Initialize()
            ReDim med(10, 6)
            ReDim mens(12, 10, 6)
        End Sub
    End Structure

    Public Structure codigo

        Public sim As Long
        Public clim As Long
        Public soil As Long
        Public water As Long
        Public irrig As Long
        Public crop As Long

    End Structure

    Public Structure tipo_probl
        Public total As Short
        Public actual As Short
    End Structure

    Public code As codigo
    Public crop_type As Byte
    Public colores(2) As Object
    Public termwaterbal(1) As Object

    Public solmodel(6) As Boolean

    Public rotcolfrm2 As Object
    Public rotmshfrm4 As Object
    Public data_found(5) As Boolean

    Public pregunta As String
    Public DataBase As String
    Public input_table_name As String

    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    Public Sub KillTheForm()
        Form10.Close()
    End Sub

    Public aporte(,) As Double
    Public drenaje(,) As Double
    Public drenaje_anual() As Double
    Public remax() As Double
    Public remaxreal(,) As Double
    Public aguadisp(,) As Double
    Public reserva(,) As Double
    Public evtc_capa(,) As Double
    Public evtr_capa(,) As Double
    Public volagua(,) As Double
    Public Hvshc(,) As Double
    Public etiquetaT As String
    ''' <summary>
    ''' In this Dim form every listed name takes the type written at the end, so all three totals
    ''' are Double; the same holds for the other comma lists below.
    ''' </summary>
    Public lluvia_anual, evtr_anual, evtc_anual As Double
    Public evtrnew, evtrold As Double
    Public eaevtr As Double
    Public mes_hidro As Short
    Public LF, invD As Double
    Public efic As Double
    Public factorcc, factorsat, factordre, factorhumc, factor As Double
    Public factor_mens(,) As Double
    Public factor_shc(,,) As Double
    Public factor_cc(,,) As Double
    Public factor_cc_mens(,) As Double
    Public factor_sat_mens(,) As Double
    Public factor_shc_mens(,) As Double
    Public Csol As composicion
    Public capcamp, saturacion As Double
    Public s As String
    Public concentracion As Double
    Public iter As Short
    Public diferencia_evt As Double
    Public nom_simulation As String
    Public ext_pat As String
    Public agua_riego As String

    Public problema As tipo_probl

    Public PctHecho As Double

    Public ix, jj, ii As Short
    Public Index As Integer
    Public sim, Nsim As Short

    Public Pct As Double
    Public hoja_datos, hoja_lote As String
    Public row_data As Short
    Public hoja() As String, part(,,) As Double
    Public term_max, escala As Double
    Public data_tot_found As Boolean
    Public report As String
    ''' <summary>
    ''' i, j and the other module-level counters are reused as loop variables by several routines
    ''' here, so their value after any call reflects that routine's last loop.
    ''' </summary>
    Public i, j As Short, sol As Short, area As Short, tipo_cultivo As Short
    Public water_in, water_out As Double
    Public eawater, log_pCO2prom As Double

    Public evtcultivo(12) As Double

    Public row(6) As Short
    Public export(2) As Boolean
    Public Hvshc_mens(12) As Double
    Public Re_mes(12), Re_mesmax(12) As Double
    Public Aw(12) As Double
    Public Ks(12) As Double
    Public evtr_mensual(12) As Double
    Public etiquetamm As New FixedLengthString(4)

    Public factorconc(6) As Double
    ''' <summary>
    ''' Rows are months 1 to 12; columns 3 to 9 hold the CTmens ratios and column 10 the alcmens
    ''' ratio, as filled by FACTOR_CONC_AGUA_RIEGO.
    ''' </summary>
    Public fCR(12, 10) As Double

    Public sim_error As Boolean

    ''' <summary>
    ''' The first pass balances water with the crop evapotranspiration already in evtc. Later passes
    ''' scale the basal coefficient by Ks, which comes from the share of maximum storage held in the
    ''' rooted layers. Those passes redistribute it per layer and rebalance. The loop ends when
    ''' annual actual evapotranspiration changes by less than 0.01 percent, or after the pass where
    ''' iter passes 50.
    ''' </summary>
    Public Sub CRTL_BALANCE_HIDRICO()
        Dim capa_tope As Short
        Call ENTRADA_DE_AGUA_ANUAL_Y_ET0()
        Call EVT_CULT_MENS_CAPA()
        iter = 0
        evtrold = 0
        Do
            For Module3.mes = 1 To 12
                Ks(Module3.mes) = 1
            Next Module3.mes
            Call BALANCE_HIDRICO()
            For Module3.mes = 1 To 12
                Re_mes(Module3.mes) = 0 : Re_mesmax(Module3.mes) = 0
            Next Module3.mes
            For Module3.mes = 1 To 12
                ' Only layers down to capas(mes) count toward the month's stored and maximum
                ' water, so a shallow root zone ignores deeper storage.
                capa_tope = capas(Module3.mes)
                For Module5.capa = 1 To capa_tope
                    Re_mes(Module3.mes) += reserva(Module3.mes, Module5.capa)
                    Re_mesmax(Module3.mes) += remaxreal(Module3.mes, Module5.capa)
                Next Module5.capa

                Aw(Module3.mes) = (100 * Re_mes(Module3.mes) / Re_mesmax(Module3.mes))
                'cálculo del factor de reducción Ks
                Ks(Module3.mes) = Math.Log(Aw(Module3.mes) + 1) / Math.Log(101)
                Module3.Kcb_AS_Ks(Module3.mes) = Module3.Kcb_AS(Module3.mes) * Ks(Module3.mes)
                Module3.Kc(Module3.mes) = Module3.Kcb_AS_Ks(Module3.mes) + Module3.Ke(Module3.mes)
                Module2.evtc(Module3.mes) = Module2.evt0(Module3.mes) * Module3.Kc(Module3.mes)
            Next Module3.mes
            Call EVT_CULT_MENS_CAPA()
            Call BALANCE_HIDRICO()
            Call EVT_REAL_ANUAL()
            evtrnew = evtr_anual
            ' evtrold starts at 0, so a nonzero first result gives eaevtr = 100 and forces at
            ' least a second pass; when evtrnew is 0, eaevtr keeps its previous value.
            If evtrnew <> 0 Then eaevtr = 100.0# * Math.Abs((evtrnew - evtrold) / evtrnew)
            evtrold = evtrnew
            iter = iter + 1
        Loop Until (eaevtr < 0.01) Or (iter > 50)

    End Sub

    ''' <summary>
    ''' Layers are solved top-down, each for a full year, so a deeper layer reads the upper layer's
    ''' drainage for the same month. Storage before the first hydrological month starts at zero.
    ''' Each repeat begins from the storage left by the previous pass, and the loop stops once rain
    ''' plus irrigation equals actual evapotranspiration plus bottom drainage within 0.01 percent.
    ''' </summary>
    Public Sub BALANCE_HIDRICO()
        i = 0

        For Module5.capa = 1 To capas_disc
            ' Hydrological month 1 is calendar month 9, so reserva(8) is the storage the year
            ' starts from.
            reserva(8, Module5.capa) = 0
        Next Module5.capa
        Do
            For Module5.capa = 1 To capas_disc
                ''HIDROLOGICO
                For mes_hidro = 1 To 12
                    ' MESC walks the calendar from September through August.
                    Module3.mes = MESC(mes_hidro)
                    If Module3.mes = 1 Then
                        ' January reads the previous month's storage from index 0, so December's
                        ' end storage is copied there first.
                        reserva(0, Module5.capa) = reserva(12, Module5.capa)
                    End If
                    If Module5.capa = 1 Then
                        aporte(Module3.mes, Module5.capa) = Module2.clima.lluvia(Module3.mes) + Module3.riego.vol(Module3.mes)
                    Else
                        aporte(Module3.mes, Module5.capa) = drenaje(Module3.mes, Module5.capa - 1)
                    End If
                    aguadisp(Module3.mes, Module5.capa) = reserva(Module3.mes - 1, Module5.capa) + aporte(Module3.mes, Module5.capa)
                    ' Example with previous storage 20, inflow 50, demand 30 and capacity 30:
                    ' available water is 70, evapotranspiration is 30, and 40 remains. Storage
                    ' fills to 30 and 10 drains to the next layer.
                    If aguadisp(Module3.mes, Module5.capa) > evtc_capa(Module3.mes, Module5.capa) Then
                        evtr_capa(Module3.mes, Module5.capa) = evtc_capa(Module3.mes, Module5.capa)
                        aguadisp(Module3.mes, Module5.capa) = aguadisp(Module3.mes, Module5.capa) - evtc_capa(Module3.mes, Module5.capa)
                        If aguadisp(Module3.mes, Module5.capa) > remaxreal(Module3.mes, Module5.capa) Then
                            reserva(Module3.mes, Module5.capa) = remaxreal(Module3.mes, Module5.capa)
                            drenaje(Module3.mes, Module5.capa) = aguadisp(Module3.mes, Module5.capa) - remaxreal(Module3.mes, Module5.capa)
                        Else
                            reserva(Module3.mes, Module5.capa) = aguadisp(Module3.mes, Module5.capa)
                            drenaje(Module3.mes, Module5.capa) = 0
                        End If
                    Else
                        ' When inflow cannot meet demand, all available water evaporates (never
                        ' negative), and the layer ends the month empty with no drainage.
                        If aguadisp(Module3.mes, Module5.capa) >= 0 Then
                            evtr_capa(Module3.mes, Module5.capa) = aguadisp(Module3.mes, Module5.capa)
                        Else
                            evtr_capa(Module3.mes, Module5.capa) = 0
                        End If
                        reserva(Module3.mes, Module5.capa) = 0
                        drenaje(Module3.mes, Module5.capa) = 0
                    End If
                Next mes_hidro
            Next Module5.capa
            Call EVT_REAL_ANUAL()
            Call DRENAJE_ANUAL_CAPAS()
            water_out = evtr_anual + drenaje_anual(capas_disc)
            eawater = 100.0# * Math.Abs(water_in - water_out) / water_in
            i = i + 1
        Loop Until (eawater < 0.01)
    End Sub

    ''' <summary>
    ''' Each entry is the previous month's value over the current month's, with January wrapping to
    ''' December. BALANCE_SAL multiplies carried-over concentration by it when the water's
    ''' composition changes between months.
    ''' </summary>
    Public Sub FACTOR_CONC_AGUA_RIEGO()
        For i = 3 To 9
            fCR(1, i) = CTmens(12, i) / CTmens(1, i)
        Next i
        fCR(1, 10) = alcmens(12) / alcmens(1)
        For Module3.mes = 2 To 12
            For i = 3 To 9
                fCR(Module3.mes, i) = CTmens(Module3.mes - 1, i) / CTmens(Module3.mes, i)
            Next i
            fCR(Module3.mes, 10) = alcmens(Module3.mes - 1) / alcmens(Module3.mes)
        Next Module3.mes
    End Sub

    Public Sub BALANCE_SAL()
        ' The layers counted for the averages scale with depth: 10 layers over depth 100 with
        ' prof_factor_cc 30 gives 3.
        If prof_disc <> 0 Then capas_factor_cc = capas_disc * prof_factor_cc / prof_disc
        Call DENSAP_PROMEDIO()
        ' pedotransfer 0 uses the averaged measured moisture values, while 1 derives saturation
        ' and field capacity from texture, organic matter and carbonate through HGRAVBBV.
        If pedotransfer = 0 Then
            Call HUMEDAD_GRAV_SAT_VOL_CC_PROMEDIO()
            Hgcap_camp = Hvcap_camp / dens_ap_cc
        End If
        Call CALCITA_YESO_PROMEDIO()
        If pedotransfer = 1 Then
            Call TEXT_MOS_PROMEDIO()
            Hgsaturacion = HGRAVBBV(arcilla, arena, matorg, carbonato, "saturación")
            Hgcap_camp = HGRAVBBV(arcilla, arena, matorg, carbonato, "capacidad de campo")
            Hvcap_camp = Hgcap_camp * dens_ap_cc
        End If

        ' The starting month-0 factor of each layer is annual irrigation over that layer's annual
        ' drainage, repeated for ion indices 3 to 10; a layer with zero drainage keeps whatever it
        ' held.
        For ii = 3 To 10 '3 Cálculo del factor de concentracion del suelo (F.C.(sol.)=f3*Hv)
            For Module5.capa = 1 To capas_disc '4 número de capas
                If drenaje_anual(Module5.capa) <> 0 Then factor_shc(0, Module5.capa, ii) = Module3.riego.vol_anual / (drenaje_anual(Module5.capa))
            Next Module5.capa '4
        Next ii '2
        ' Five sweeps over the year. Each ends by copying December into month 0 so the next sweep
        ' starts from the year-end state.
        For i = 1 To 5
            For ii = 3 To 10 '5 Factor de Concentración del suelo
                For Module5.capa = 1 To capas_disc '6  capas
                    For Module3.mes = 1 To 12 '7. meses
                        ' Top layer: the stored amount carried from last month, rescaled by fCR,
                        ' plus this month's irrigation volume, divided by the water held plus the
                        ' water drained.
                        If Module5.capa = 1 Then factor_shc(Module3.mes, Module5.capa, ii) = ((factor_shc(Module3.mes - 1, Module5.capa, ii) * volagua(Module3.mes - 1, Module5.capa)) * fCR(Module3.mes, ii) + Module3.riego.vol(Module3.mes)) / (volagua(Module3.mes, Module5.capa) + drenaje(Module3.mes, Module5.capa))
                        ' Deeper layers replace irrigation with the upper layer's drainage at the
                        ' upper layer's factor for the same month, already computed because layers
                        ' run top-down.
                        If Module5.capa > 1 Then factor_shc(Module3.mes, Module5.capa, ii) = (volagua(Module3.mes - 1, Module5.capa) * factor_shc(Module3.mes - 1, Module5.capa, ii) * fCR(Module3.mes, ii) + drenaje(Module3.mes, Module5.capa - 1) * factor_shc(Module3.mes, Module5.capa - 1, ii)) / (volagua(Module3.mes, Module5.capa) + drenaje(Module3.mes, Module5.capa))
                    Next Module3.mes '7.
                    factor_shc(0, Module5.capa, ii) = factor_shc(12, Module5.capa, ii)
                Next Module5.capa '6.
            Next ii '5
        Next i '3

        For Module5.capa = 1 To capas_disc '12 capas para calculo de factor_cc de todo el suelo
            If pedotransfer = 1 Then suelo.Hgsat(Module5.capa) = HGRAVBBV(suelo.arc(Module5.capa), suelo.are(Module5.capa), suelo.mo(Module5.capa), suelo.cce(Module5.capa), "saturación")
            suelo.Hvsat(Module5.capa) = (2.65 * suelo.Hgsat(Module5.capa)) / (2.65 * suelo.Hgsat(Module5.capa) + 1)
            For Module3.mes = 1 To 12 '13 meses
                ' Volumetric water content is the layer water over its thickness times 10, reduced
                ' by the percentage in suelo.ped.
                Hvshc(Module3.mes, Module5.capa) = (volagua(Module3.mes, Module5.capa) / (10 * (1 - .01 * suelo.ped(Module5.capa)) * gros_capa))
                For ii = 3 To 10 '14 Cálculo del factor de concentracion del suelo (F.C.(sol.)=f3*Hv)

                    ' Example: factor_shc 2, Hvshc 0.2 and field-capacity content 0.3 give
                    ' factor_cc ≈ 1.333.
                    factor_cc(Module3.mes, Module5.capa, ii) = factor_shc(Module3.mes, Module5.capa, ii) * Hvshc(Module3.mes, Module5.capa) / (suelo.Hvcc(Module5.capa))
                Next ii '14
            Next Module3.mes '13
        Next Module5.capa '12
        ' These sums add onto what factor_cc_mens and factor_shc_mens already contain, so they
        ' must hold zeros on entry for the results to be plain averages over the top
        ' capas_factor_cc layers.
        For ii = 3 To 10 '23 Factor de concentracion mensual
            For Module3.mes = 1 To 12 '34 meses
                For Module5.capa = 1 To capas_factor_cc '35 capas
                    factor_cc_mens(Module3.mes, ii) = factor_cc_mens(Module3.mes, ii) + factor_cc(Module3.mes, Module5.capa, ii)
                    factor_shc_mens(Module3.mes, ii) = factor_shc_mens(Module3.mes, ii) + factor_shc(Module3.mes, Module5.capa, ii)
                Next Module5.capa '35
                factor_cc_mens(Module3.mes, ii) = factor_cc_mens(Module3.mes, ii) / capas_factor_cc
                factor_shc_mens(Module3.mes, ii) = factor_shc_mens(Module3.mes, ii) / capas_factor_cc
                factor_sat_mens(Module3.mes, ii) = factor_cc_mens(Module3.mes, ii) * Hgcap_camp / Hgsaturacion
            Next Module3.mes '34
        Next ii '23
    End Sub

    ''' <summary>
    ''' Reads Hvshc from BALANCE_SAL, averages it over the top capas_factor_cc layers for each
    ''' month, then averages the twelve months into Hvhum_camp.
    ''' </summary>
    Public Sub HUMEDAD_DE_CAMPO()
        For Module3.mes = 1 To 12
            Hvshc_mens(Module3.mes) = 0
        Next Module3.mes
        For Module3.mes = 1 To 12
            For Module5.capa = 1 To capas_factor_cc
                Hvshc_mens(Module3.mes) = Hvshc_mens(Module3.mes) + Hvshc(Module3.mes, Module5.capa)
            Next Module5.capa
            Hvshc_mens(Module3.mes) = Hvshc_mens(Module3.mes) / capas_factor_cc
        Next Module3.mes
        Hvhum_camp = 0
        For Module3.mes = 1 To 12
            Hvhum_camp = Hvhum_camp + Hvshc_mens(Module3.mes)
        Next Module3.mes
        Hvhum_camp = Hvhum_camp / 12
    End Sub

    ''' <summary>
    ''' Sets water_in, the inflow that BALANCE_HIDRICO's closing test compares against
    ''' evapotranspiration plus drainage.
    ''' </summary>
    Public Sub ENTRADA_DE_AGUA_ANUAL_Y_ET0()
        clima.lluvia_anual = 0
        riego.vol_anual = 0
        clima.evt0_anual = 0

        For i = 1 To 12

            clima.lluvia_anual = clima.lluvia_anual + clima.lluvia(i)
            riego.vol_anual = riego.vol_anual + riego.vol(i)
            clima.evt0_anual = clima.evt0_anual + clima.evt0(i)

        Next i

        water_in = (clima.lluvia_anual + riego.vol_anual)
    End Sub
    ''' <summary>
    ''' The entry for the last layer is the deep drainage that leaves the profile and enters
    ''' water_out.
    ''' </summary>
    Public Sub DRENAJE_ANUAL_CAPAS()
        For Module5.capa = 1 To capas_disc
            drenaje_anual(Module5.capa) = 0
        Next Module5.capa
        For Module5.capa = 1 To capas_disc
            For Module3.mes = 1 To 12
                drenaje_anual(Module5.capa) = drenaje_anual(Module5.capa) + drenaje(Module3.mes, Module5.capa)
            Next Module3.mes
        Next Module5.capa
    End Sub

    ''' <summary>
    ''' Example for factorconc(1): irrigation 600 and two layers draining 200 and 300 give invD ≈
    ''' 0.008333, so 600 × 0.008333 / 2 = 2.5. A layer with zero drainage adds nothing to invD but
    ''' still counts in the divisor. Each later factor rescales the one before it, and a zero guard
    ''' leaves that entry unchanged.
    ''' </summary>
    Public Sub FACTOR_CONC()
        invD = 0
        For Module5.capa = 1 To capas_factor_cc
            If drenaje_anual(Module5.capa) <> 0 Then
                invD = invD + 1 / (drenaje_anual(Module5.capa))
            End If
        Next Module5.capa

        If capas_factor_cc <> 0 Then factorconc(1) = (riego.vol_anual * invD) / capas_factor_cc

        If Hvhum_camp <> 0 Then factorconc(2) = factorconc(1) * Hvhum_camp / Hvcap_camp
        If Hgsaturacion <> 0 Then factorconc(3) = factorconc(2) * Hgcap_camp / Hgsaturacion
        If drenaje_anual(capas_factor_cc) <> 0 Then factorconc(4) = riego.vol_anual / (drenaje_anual(capas_factor_cc))
        factorconc(5) = factorconc(4)
        If suelo.dapcc(capas_factor_cc) <> 0 And suelo.Hgsat(capas_factor_cc) <> 0 Then factorconc(6) = factorconc(5) * suelo.Hvcc(capas_factor_cc) / (suelo.dapcc(capas_factor_cc) * suelo.Hgsat(capas_factor_cc))
        concentracion = 0

        For i = 3 To 9
            concentracion = concentracion + CT(i)
        Next i

        ' LF is the drainage below the counted layers as a share of all water supplied, and
        ' diferencia_evt is the percent by which actual evapotranspiration falls short of crop
        ' demand.
        If (riego.vol_anual + clima.lluvia_anual) <> 0 Then LF = drenaje_anual(capas_factor_cc) / (riego.vol_anual + clima.lluvia_anual)
        If evtc_anual <> 0 Then diferencia_evt = (1 - evtr_anual / evtc_anual) * 100.0#
    End Sub

    ''' <summary>
    ''' Computes unstressed crop evapotranspiration: basal coefficient scaled by AS_suelo plus Ke,
    ''' times evt0. The Kcb_AS values it sets are what CRTL_BALANCE_HIDRICO later multiplies by Ks.
    ''' </summary>
    Public Sub EVT_MENSUAL()
        Call COEF_SUELO_MENS()
        Call AREA_SOM_MAX()
        evtc_anual = 0
        For i = 1 To 12
            Kcb_AS(i) = AS_suelo * Kcb(i)
            Kc(i) = Kcb_AS(i) + Ke(i)
            evtc(i) = evt0(i) * Kc(i)
            evtcultivo(i) = evtc(i)
            evtc_anual = evtc_anual + evtcultivo(i)
        Next i
    End Sub
    ''' <summary>
    ''' Splits each month's days among the five stages of each crop, keeping in diabase the last day
    ''' already assigned. A stage ending inside the month receives its share and the walk moves to
    ''' the next stage, wrapping to the next crop and back to crop 1. Otherwise the rest of the
    ''' month goes to the current stage. Example: month length 31, stage ending day 20, diabase 0
    ''' gives 20/31 ≈ 0.645; if the next stage ends later, the month's remaining 11/31 goes to it.
    ''' </summary>
    Public Sub FRACCION_MENS_ANUALES()
        For Module3.mes = 1 To 12
            For Module3.periodo = 1 To 5
                For Module3.cult = 1 To Module3.Ncult
                    part(Module3.mes, Module3.periodo, Module3.cult) = 0
                Next Module3.cult
            Next Module3.periodo
        Next Module3.mes
        For Module3.cult = 1 To Module3.Ncult
            Call DIAS_ETAPA(Module3.cult)
        Next Module3.cult
        Call DIA_COMIENZO_ETAPA()
        Call Module3.PRIMER_DIA_DESARROLLO()
        Module3.periodo = periodopeq
        Module3.cult = cultpeq
        diabase = 0
        contador = 1
        Module3.mes = 1
        Do
            ' contador caps stage closings at 5 × Ncult, so once every stage has ended, the
            ' remaining months fall wholly to the current stage.
            If Module3.finmes(Module3.mes) >= cultivo(Module3.cult).diadesarrollo(Module3.periodo) And contador <= 5 * Module3.Ncult Then
                part(Module3.mes, Module3.periodo, Module3.cult) = (cultivo(Module3.cult).diadesarrollo(Module3.periodo) - diabase) / Module3.duracionmes(Module3.mes)
                If Module3.finmes(Module3.mes) = cultivo(Module3.cult).diadesarrollo(Module3.periodo) Then
                    Module3.mes = Module3.mes + 1
                    If Module3.mes > 12 Then Exit Do
                End If
                diabase = cultivo(Module3.cult).diadesarrollo(Module3.periodo)
                Module3.periodo = Module3.periodo + 1
                contador = contador + 1
                If Module3.periodo > 5 Then
                    Module3.periodo = 1
                    Module3.cult = Module3.cult + 1
                    If Module3.cult > Module3.Ncult Then Module3.cult = 1
                End If
            Else
                part(Module3.mes, Module3.periodo, Module3.cult) = (Module3.finmes(Module3.mes) - diabase) / Module3.duracionmes(Module3.mes)
                diabase = Module3.finmes(Module3.mes)
                Module3.mes = Module3.mes + 1
            End If
        Loop Until Module3.mes > 12
    End Sub

    ''' <summary>
    ''' The running sum of the alternating terms gives offsets 0, +1, -1, +2, -2…, so the result is
    ''' the value nearest num divisible by factor, preferring the upper one on ties. Example: num 7
    ''' and factor 5 tries 7, 8, 6, 9, 5 and returns 5.
    ''' </summary>
    Function multiplo(ByRef num As Short, ByRef factor As Object) As Short

        'factor es el factor por el que se quiere multiplicar

        Dim i, sumando As Short

        sumando = 0
        Do
            'suma alterna
            sumando = sumando + (i * ((-1) ^ (i + 1)))


            multiplo = num + sumando
            i = i + 1
        Loop Until (multiplo Mod factor) = 0
    End Function
    Function DECI(ByRef num As Double) As Double
        ' num \ 1L converts num to Long by rounding, so 2.7 gives 3 and a difference of -0.3,
        ' which the next step lifts to 0.7; the result is always in [0, 1).
        Dim anumber As Double = num - num \ 1L
        If anumber < 0 Then anumber += 1
        DECI = anumber
    End Function
    Function NUMERO_MES(ByRef mes As String) As Short
        'regresa el numero del mes, dado el nombre del mes
        Dim imes As Short
        Dim vmes As Object = New Object() {"enero", "febrero", "marzo", "abril", "mayo", "junio", "julio", "agosto", "septiembre", "octubre", "noviembre", "diciembre"}

        imes = 0
        ' mes must equal one of the twelve lowercase Spanish names; any other text drives the
        ' index past the array's end.
        Do While mes <> vmes(imes)
            imes = imes + 1
        Loop
        NUMERO_MES = imes + 1

    End Function
    ''' <summary>
    ''' Maps hydrological month to calendar month: 1 gives 9, 4 gives 12, 5 gives 1 and 12 gives 8.
    ''' </summary>
    Public Function MESC(ByRef mes_hidrologico As Short) As Short
        'MESC= mes calendario
        MESC = mes_hidrologico - 4
        If mes_hidrologico < 5 Then MESC = MESC + 12
    End Function
    ''' <summary>
    ''' ind runs from 1 to 12. idioma 0 picks Spanish and 1 English; any other value returns
    ''' Nothing.
    ''' </summary>
    Function MESBREV(ByRef ind As Short, ByVal idioma As Integer) As String
        Dim meses_espa, meses_ing As Object
        meses_espa = New Object() {"Ene", "Feb", "Mar", "Abr", "May", "Jun", "Jul", "Ago", "Sep", "Oct", "Nov", "Dic"}
        meses_ing = New Object() {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}

        If idioma = 0 Then
            MESBREV = meses_espa(ind - 1)
        End If
        If idioma = 1 Then
            MESBREV = meses_ing(ind - 1)
        End If
    End Function

    ''' <summary>
    ''' Monthly actual evapotranspiration is the sum over all layers, and the annual figure adds the
    ''' twelve months.
    ''' </summary>
    Public Sub EVT_REAL_ANUAL()
        evtr_anual = 0
        For i = 1 To 12
            evtr_mensual(i) = 0
            For Module5.capa = 1 To capas_disc
                evtr_mensual(i) = evtr_mensual(i) + evtr_capa(i, Module5.capa)
            Next Module5.capa
            evtr_anual = evtr_anual + evtr_mensual(i)
        Next i
    End Sub
    ''' <summary>
    ''' Largest monthly value among rain, irrigation, crop and actual evapotranspiration and
    ''' bottom-layer drainage; starting from 0 means all-negative series yield 0.
    ''' </summary>
    Public Sub TERMINO_MAX_BALANCE()
        term_max = 0
        For i = 1 To 12
            If clima.lluvia(i) > term_max Then term_max = clima.lluvia(i)
            If riego.vol(i) > term_max Then term_max = riego.vol(i)
            If evtcultivo(i) > term_max Then term_max = evtcultivo(i)
            If evtr_mensual(i) > term_max Then term_max = evtr_mensual(i)
            If drenaje(i, capas_disc) > term_max Then term_max = drenaje(i, capas_disc)
        Next i
    End Sub
    Public Sub EVT0_DIARIA_MENS_EXTERNO()
        For i = 1 To 12
            evt0(i) = clima.evt0(i)
        Next i
    End Sub

End Module
