' Turns sampled soil horizons into a profile of equal-thickness layers and derives per-layer water
' limits, maximum water reserve, monthly root depth, shaded area and the spread of crop
' evapotranspiration over the layers. It also holds a textural classifier and several pedotransfer
' regressions. All state lives in module fields and the `suelo` record. DATOS_SUELO copies the
' staged sample arrays into `suelo` and allocates every layer and monthly array for 64 layers, so
' it must run before any routine that indexes by layer. PROP_FISICAS needs `prof_disc` and
' `capas_evap` already set, and the *_PROMEDIO routines read the layer values it fills.
Imports VB = Microsoft.VisualBasic
Module Module5
    ' 20-5-2014
    ' rutinas para el cálculo de las propiedades físicas del suelo

    Structure fichasuelo
        Dim nombre As String
        Dim numero As Short
        Dim localidad As String
        Dim provincia As String
        Dim cultivo As String
        Dim xutm As Double
        Dim yutm As Double
        Dim altitud As Short
        ''' <summary>
        ''' Number of samples; every array ending in M is indexed 1 to this count.
        ''' </summary>
        Dim Mmuestras As Short
        ''' <summary>
        ''' Bottom depth of each sample, with element 0 set to the surface (0) so the first sample
        ''' starts there.
        ''' </summary>
        Dim profmuestra() As Double
        ''' <summary>
        ''' Bottom depth of each discretized layer; element 0 is the surface.
        ''' </summary>
        Dim profcapa() As Double
        Dim PedM() As Double
        Dim ArcM() As Double
        Dim LimM() As Double
        Dim AreM() As Double
        Dim dapM() As Double
        Dim dapccM() As Double
        Dim moM() As Double
        Dim HvpmM() As Double
        Dim HvccM() As Double
        Dim HvsatM() As Double
        Dim HgsatM() As Double
        Dim cceM() As Double
        Dim yesoM() As Double
        Dim log_pCO2M() As Double

        ''' <summary>
        ''' Per-layer arrays, indexed 1 to capas_disc, built by thickness-weighting the sample
        ''' arrays above.
        ''' </summary>
        Dim ped() As Double
        Dim arc() As Double
        Dim lim() As Double
        Dim are() As Double
        Dim dap() As Double
        Dim dapcc() As Double
        Dim mo() As Double
        Dim Hvpm() As Double
        Dim Hvcc() As Double
        Dim Hvsat() As Double
        Dim Hgsat() As Double
        Dim cce() As Double
        Dim yeso() As Double
        Dim log_pCO2() As Double
        Dim pH() As Double
        Dim Alk() As Double
        ''' <summary>
        ''' Lower-limit factor on the wilting-point content: 0.5 within the evaporation depth, 1
        ''' below it.
        ''' </summary>
        Dim evap_lim() As Double
    End Structure

    ''' <summary>
    ''' Staging copies of the sample data that DATOS_SUELO copies into `suelo`.
    ''' </summary>
    Public nombre As String
    Public numero As Short
    Public localidad As String
    Public Mmuestras As Short
    ''' <summary>
    ''' Whole-number depths; they become Double when copied into `suelo.profmuestra`.
    ''' </summary>
    Public profmuestra() As Short
    Public PedM() As Double
    Public ArcM() As Double
    Public LimM() As Double
    Public AreM() As Double
    Public dapM() As Double
    Public dapccM() As Double
    Public moM() As Double
    Public cceM() As Double
    Public yesoM() As Double
    Public log_pCO2M() As Double
    Public HvpmM() As Double
    Public HvccM() As Double
    Public HvsatM() As Double
    Public HgsatM() As Double
    Public suelo As fichasuelo
    Public arena As Double
    Public limo As Double
    Public arcilla As Double
    Public matorg As Double
    Public textura As String
    Public prof_disc As Double
    Public prof_raiz_max As Double
    Public prof_evap As Double
    Public prof_factor_cc As Double
    Public gros_capa As Double
    ''' <summary>
    ''' Number of layers the profile is split into; DATOS_SUELO sets it to 64.
    ''' </summary>
    Public capas_disc As Short
    Public capas_raiz_max As Double
    Public capas_evap As Double
    ''' <summary>
    ''' Number of top layers averaged by the *_PROMEDIO routines.
    ''' </summary>
    Public capas_factor_cc As Short
    Public capa_drenaje As Short
    ''' <summary>
    ''' Shared loop cursor: several routines here assign it, so one routine's loop must not call
    ''' another that also uses it.
    ''' </summary>
    Public capa As Short
    Public cuarto As Short
    ''' <summary>
    ''' Running lower boundary, reset by PROF_CAPAS and EVT_CULT_MENS_CAPA before use.
    ''' </summary>
    Public base As Double
    Public basecapa As Double
    Public reserva_de_agua As Short
    Public Hg_sol_sim As Double
    Public Hgsaturacion As Double
    Public Hgcap_camp As Double
    Public Hvcap_camp As Double
    Public Hvhum_camp As Double
    Public dens_ap_cc As Double
    Public muestra As Short
    Public pedotransfer As Short
    Public ET0_assessment As Integer
    ''' <summary>
    ''' Monthly arrays use indices 1 to 12; index 0 is not read here.
    ''' </summary>
    Public prof(12) As Double
    Public capas(12) As Double
    ''' <summary>
    ''' Fraction of the crop evapotranspiration taken by each quarter of the root zone, indices 1 to
    ''' 4.
    ''' </summary>
    Public fraction_evt(4) As Double

    Public Sub DATOS_SUELO()
        suelo.Mmuestras = Mmuestras
        ' ReDim without Preserve gives fresh zero-filled arrays, which the accumulating sums in
        ' PROP_FISICAS_CAPA rely on.
        ReDim suelo.profmuestra(suelo.Mmuestras), suelo.PedM(suelo.Mmuestras)
        ReDim suelo.AreM(suelo.Mmuestras), suelo.LimM(suelo.Mmuestras), suelo.ArcM(suelo.Mmuestras), suelo.dapM(suelo.Mmuestras), suelo.moM(suelo.Mmuestras), suelo.cceM(suelo.Mmuestras), suelo.yesoM(suelo.Mmuestras), suelo.dapccM(suelo.Mmuestras), suelo.HvpmM(suelo.Mmuestras), suelo.HvccM(suelo.Mmuestras), suelo.HgsatM(suelo.Mmuestras), suelo.log_pCO2M(suelo.Mmuestras)
        ' Gives the first sample a top boundary at the surface.
        suelo.profmuestra(0) = 0
        For i = 1 To suelo.Mmuestras
            suelo.profmuestra(i) = profmuestra(i)
            suelo.PedM(i) = PedM(i)
            suelo.AreM(i) = AreM(i)
            suelo.ArcM(i) = ArcM(i)
            suelo.moM(i) = moM(i)
            suelo.cceM(i) = cceM(i)
            suelo.dapccM(i) = dapccM(i)
            suelo.HvpmM(i) = HvpmM(i)
            suelo.HvccM(i) = HvccM(i)
            suelo.yesoM(i) = yesoM(i)
            suelo.HgsatM(i) = HgsatM(i)
            suelo.log_pCO2M(i) = log_pCO2M(i)
        Next i
        capas_disc = 64
        ' Layer arrays get capas_disc + 1 elements so layers can be indexed 1 to 64 directly.
        ReDim suelo.ped(capas_disc), suelo.arc(capas_disc), suelo.are(capas_disc), suelo.Hvcc(capas_disc), suelo.Hvpm(capas_disc), suelo.dap(capas_disc), suelo.dapcc(capas_disc), suelo.mo(capas_disc), suelo.cce(capas_disc), suelo.yeso(capas_disc), suelo.log_pCO2(capas_disc), suelo.profcapa(capas_disc), suelo.evap_lim(capas_disc), suelo.Hvsat(capas_disc), suelo.Hgsat(capas_disc)
        ' Monthly layer arrays are indexed (month, layer); month 0 gets the December wrap in
        ' VOLAGUA_CAPAS.
        ReDim remax(capas_disc), remaxreal(12, capas_disc), evtc_capa(12, capas_disc), aporte(12, capas_disc), drenaje(12, capas_disc), drenaje_anual(capas_disc)
        ReDim aguadisp(12, capas_disc), reserva(12, capas_disc), evtr_capa(12, capas_disc), volagua(12, capas_disc), Hvshc(12, capas_disc)
        ReDim factor_shc(12, capas_disc, 10), factor_cc(12, capas_disc, 10)
        ReDim factor_cc_mens(12, 10), factor_sat_mens(12, 10), factor_shc_mens(12, 10), factor_mens(12, 10)

    End Sub

    ''' <summary>
    ''' Means of saturated gravimetric and field-capacity volumetric content over the top
    ''' capas_factor_cc layers.
    ''' </summary>
    Public Sub HUMEDAD_GRAV_SAT_VOL_CC_PROMEDIO()
        Hgsaturacion = 0 : Hvcap_camp = 0
        For capa = 1 To capas_factor_cc
            Hgsaturacion = Hgsaturacion + suelo.Hgsat(capa)
            Hvcap_camp = Hvcap_camp + suelo.Hvcc(capa)
        Next capa
        ' If capas_factor_cc is 0 the loop adds nothing and 0 / 0 gives NaN.
        Hgsaturacion = Hgsaturacion / capas_factor_cc
        Hvcap_camp = Hvcap_camp / capas_factor_cc
    End Sub

    Public Sub DENSAP_PROMEDIO()
        dens_ap_cc = 0
        For capa = 1 To capas_factor_cc
            dens_ap_cc = dens_ap_cc + suelo.dapcc(capa)
        Next capa
        dens_ap_cc = dens_ap_cc / capas_factor_cc
    End Sub

    Public Sub TEXT_MOS_PROMEDIO()
        arena = 0 : arcilla = 0 : matorg = 0
        For capa = 1 To capas_factor_cc
            arena = arena + suelo.are(capa)
            arcilla = arcilla + suelo.arc(capa)
            matorg = matorg + suelo.mo(capa)
        Next capa
        arena = arena / capas_factor_cc
        arcilla = arcilla / capas_factor_cc
        matorg = matorg / capas_factor_cc
    End Sub

    Public Sub CALCITA_YESO_PROMEDIO()
        ' Same top-layer mean, for carbonate and gypsum.
        carbonato = 0 : yeso = 0
        For capa = 1 To capas_factor_cc
            carbonato = carbonato + suelo.cce(capa)
            yeso = yeso + suelo.yeso(capa)
        Next capa
        carbonato = carbonato / capas_factor_cc
        yeso = yeso / capas_factor_cc
    End Sub
    Public Sub PCO2_PROMEDIO()
        log_pCO2prom = 0
        For capa = 1 To capas_factor_cc
            log_pCO2prom = log_pCO2prom + suelo.log_pCO2(capa)
        Next capa
        log_pCO2prom = log_pCO2prom / capas_factor_cc
    End Sub
    Public Sub PROF_DISCRETIZAR()
        prof_raiz_max = 0
        'patrón homogéneo para cultivo anuales (crop_type=0)
        For mes = 1 To 12

            ' Starting from 0 keeps the maximum non-negative even if every month's depth were 0.
            If prof(mes) > prof_raiz_max Then
                prof_raiz_max = prof(mes)
            End If
        Next mes
        '   profundidad máxima de discretización es el mayor valor entre profundidad máxima de raices y profundidad de capacidad de campo calculada
        If prof_factor_cc >= prof_raiz_max Then
            ' On a tie either value gives the same depth.
            prof_disc = prof_factor_cc
        Else
            prof_disc = prof_raiz_max
        End If


    End Sub
    Public Sub PROF_RAIZ_MENS()
        ' Calcula la profundidad de raices en cada mes 
        'para anuales crop_type=0 se calcula a partir del patrón de cultivos y las profundidades y fracciones en cada periodo, mediante
        'ponderaciones respecto de stándares
        'para perennes profundidad de raices es la prof_raiz_max ponderada en cada mes por Kcb respecto de Kcbmax
        If crop_type = 0 Then 'cultivos anuales
            For mes = 1 To 12
                prof(mes) = 0
            Next mes
            For mes = 1 To 12
                For cult = 1 To Ncult
                    For periodo = 1 To 4
                        ' Kcb(mes) does not depend on the period, so each crop adds prof_max ·
                        ' Kcb(mes)/Kcbetapa(3) times its summed share of the month; e.g. prof_max
                        ' 1.0, shares summing to 1, Kcb 0.6, Kcbetapa(3) 1.2 gives 0.5.
                        prof(mes) = prof(mes) + cultivo(cult).prof_max * part(mes, periodo + 1, cult) * Kcb(mes) / cultivo(cult).Kcbetapa(3)
                    Next periodo
                Next cult
            Next mes
        End If
        ' For any other crop_type prof keeps its previous values.
        If crop_type = 1 Then
            For mes = 1 To 12
                ' For example prof_raiz_max 1.2, Kcb 0.5, Kcbmax 1.0 gives 0.6; this reads
                ' prof_raiz_max, so it must already hold a value.
                prof(mes) = prof_raiz_max * Kcb(mes) / Kcbmax
            Next mes
        End If

    End Sub

    Public Sub CAPAS_RAIZ_MENS()
        ' Calcula el número de capas de raices máximas de cada mes, 
        For mes = 1 To 12
            ' Converts depth to a layer count out of 64, e.g. depth 0.75 with prof_disc 1.5 gives
            ' 32; Math.Round with 0 digits rounds halves to the even integer.
            capas(mes) = Math.Round(capas_disc * (prof(mes) / prof_disc), 0)


        Next mes
        ' For example prof_evap 0.1 with prof_disc 1.5 gives 4.27, rounded to 4 layers.
        capas_evap = Math.Round(capas_disc * prof_evap / prof_disc, 0)
        'al mínimo, si num de capas resulta menor que num de capas de evaporación, capas igual a capas evap
        For mes = 1 To 12
            ' Raises shallow root months so their layer count is at least the evaporation layers.
            If capas(mes) < capas_evap Then
                capas(mes) = capas_evap
            End If
        Next mes
    End Sub
    Public Sub AREA_SOMBREADA_MENS()
        ' Calcula el area sombreada de cada mes 
        'para anuales crop_type=0 se calcula a partir del patrón de cultivos y los sombreados y fracciones en cada periodo, mediante
        'ponderaciones respecto de stándares
        'para perennes el area sombreada es AS_suelo ponderada en cada mes por Kcb respecto de Kcbmax
        If crop_type = 0 Then
            For mes = 1 To 12
                ASom(mes) = 0
            Next mes
            For mes = 1 To 12
                For cult = 1 To Ncult
                    For periodo = 1 To 4
                        ' Same weighting as PROF_RAIZ_MENS, using each crop's maximum shaded area.
                        ASom(mes) = ASom(mes) + cultivo(cult).as_max * part(mes, periodo + 1, cult) * Kcb(mes) / cultivo(cult).Kcbetapa(3)
                    Next periodo
                Next cult
            Next mes
        End If
        If crop_type = 1 Then
            For mes = 1 To 12
                ' Reads AS_suelo, which AREA_SOM_MAX sets from a previous ASom.
                ASom(mes) = AS_suelo * Kcb(mes) / Kcbmax
            Next mes
        End If
    End Sub

    Public Sub AREA_SOM_MAX()
        'máximo a+s anual
        AS_suelo = 0
        ' Annual maximum of the monthly shaded area; stays 0 if no month is positive.
        For mes = 1 To 12
            If ASom(mes) > AS_suelo Then
                AS_suelo = ASom(mes)
            End If
        Next mes
    End Sub

    ''' <summary>
    ''' The root zone of capas(mes) layers is split into four equal quarters. Each layer receives
    ''' each quarter's share of evtc(mes) in proportion to how much of that quarter it overlaps, so
    ''' when the four fractions sum to 1 the layers sum to evtc(mes). capas(mes) must not exceed
    ''' capas_disc.
    ''' </summary>
    Public Sub EVT_CULT_MENS_CAPA()
        'Calcula la distribucion de la evapotranspiracion por capas para cada mes en funcion de las prof de raices
        For mes = 1 To 12
            For capa = 1 To capas_disc
                ' Clearing first matters because the loop below adds to these cells; layers below
                ' the root zone stay 0.
                evtc_capa(mes, capa) = 0
            Next capa
        Next mes
        For mes = 1 To 12
            capa = 1 : cuarto = 1 : base = 0
            Do
                ' A month with no root layers keeps all zeros.
                If capas(mes) = 0 Then Exit Do

                ' Layer bottom measured in quarter units (0 to 4); at the last layer it is exactly
                ' 4.
                basecapa = 4 * capa / capas(mes)
                ' Layer ends inside the current quarter: book the remaining slice and move to the
                ' next layer. Trace with 2 layers: layer 1 gets f1 + f2 and layer 2 gets f3 + f4,
                ' each times evtc.
                If cuarto >= basecapa Then
                    evtc_capa(mes, capa) = evtc_capa(mes, capa) + fraction_evt(cuarto) * evtc(mes) * (basecapa - base)
                    ' When a layer ends exactly on a quarter boundary both cursors advance
                    ' together.
                    If cuarto = basecapa Then cuarto = cuarto + 1
                    base = basecapa
                    capa = capa + 1
                Else
                    ' Layer runs past this quarter: book the part up to the quarter's end and
                    ' continue in the next quarter with the same layer.
                    evtc_capa(mes, capa) = evtc_capa(mes, capa) + fraction_evt(cuarto) * evtc(mes) * (cuarto - base)
                    base = cuarto
                    cuarto = cuarto + 1
                End If
            Loop While cuarto <= 4
        Next mes
    End Sub

    Public Sub PROP_FISICAS()
        ' Untyped, so coc is an Object and the weights below use late binding.
        Dim coc
        ' Stretches the deepest sample down to prof_disc so the sample data reach every layer.
        If prof_disc > suelo.profmuestra(suelo.Mmuestras) Then suelo.profmuestra(suelo.Mmuestras) = prof_disc
        gros_capa = prof_disc / capas_disc
        ' Also resets base to 0, which the merge loop below needs as its start.
        PROF_CAPAS()
        ' Merge walk over sample and layer boundaries in depth order. Each slice between
        ' consecutive boundaries adds sample values weighted by slice thickness / gros_capa.
        ' Example with gros_capa 0.1 and sample 1 ending at 0.25: layer 3 gets 0.5 of sample 1,
        ' then 0.5 of sample 2.
        muestra = 1 : capa = 1
        Do
            If suelo.profmuestra(muestra) >= suelo.profcapa(capa) Then ' el suelo a considerar en esta capa se llega a abarcar desde la profundidad base (base) hasta la profundidad de la capa
                ' Thickness of the slice as a fraction of a layer; all slices in one layer sum to
                ' 1.
                coc = (suelo.profcapa(capa) - base) / gros_capa
                PROP_FISICAS_CAPA(capa, muestra, coc, pedotransfer)
                base = suelo.profcapa(capa)
                ' Moves to the next sample only when both boundaries coincide; the float
                ' comparison needs exact equality.
                If suelo.profmuestra(muestra) = suelo.profcapa(capa) Then muestra = muestra + 1
                capa = capa + 1
            Else 'en esa capa no se llega a abarcar ni siquiera una muestra completa. Es el caso de no tener profundidades de muestreo coherentes con las profundidades de las capas
                coc = (suelo.profmuestra(muestra) - base) / gros_capa
                PROP_FISICAS_CAPA(capa, muestra, coc, pedotransfer)
                base = suelo.profmuestra(muestra)
                muestra = muestra + 1
            End If

        Loop While capa <= capas_disc And muestra <= Mmuestras
        ' Runs after every layer is filled, since these formulas read the averaged layer values.
        For capa = 1 To capas_disc
            If pedotransfer = 1 Then

                ' Gravimetric field capacity times bulk density at field capacity gives volumetric
                ' content.
                suelo.Hvcc(capa) = suelo.dapcc(capa) * HGRAVBBV(suelo.arc(capa), suelo.are(capa), suelo.mo(capa), suelo.cce(capa), "capacidad de campo")
                suelo.Hvpm(capa) = HVOLVBBV(suelo.arc(capa), suelo.are(capa), suelo.cce(capa), "punto de marchitez")
            End If
            ' capas_evap must already be computed (CAPAS_RAIZ_MENS).
            If capa <= capas_evap Then
                suelo.evap_lim(capa) = 0.5
            Else
                suelo.evap_lim(capa) = 1
            End If
            ' Reserve between field capacity and evap_lim × wilting point, reduced by stone
            ' content. Example: Hvcc 0.30, Hvpm 0.15, evap_lim 0.5, ped 20, gros_capa 2 gives 10 ×
            ' 0.225 × 0.8 × 2 = 3.6.
            remax(capa) = 10 * (suelo.Hvcc(capa) - suelo.evap_lim(capa) * suelo.Hvpm(capa)) * (1 - 0.01 * suelo.ped(capa)) * gros_capa  'máxima reserva de la capa
        Next capa
        For capa = 1 To capas_disc
            ' La reserva real se va actualizando a partir de la máxima reserva de la capa
            For mes = 1 To 12
                ' Every month starts from the layer's maximum reserve.
                remaxreal(mes, capa) = remax(capa)
            Next mes
        Next capa
    End Sub
    ''' <summary>
    ''' pedotransfer 0 averages the measured water contents, 1 the texture and organic matter; the
    ''' other properties are averaged in both cases.
    ''' </summary>
    Public Sub PROP_FISICAS_CAPA(ByRef capa, ByRef muestra, ByRef coc, ByRef pedotransfer)
        ' Adds onto the layer's current value, so a layer only ends up as a weighted mean when it
        ' starts from the zeros left by DATOS_SUELO.
        If pedotransfer = 0 Then
            suelo.Hgsat(capa) = suelo.Hgsat(capa) + suelo.HgsatM(muestra) * coc
            suelo.Hvcc(capa) = suelo.Hvcc(capa) + suelo.HvccM(muestra) * coc
            suelo.Hvpm(capa) = suelo.Hvpm(capa) + suelo.HvpmM(muestra) * coc
        End If
        If pedotransfer = 1 Then
            suelo.are(capa) = suelo.are(capa) + suelo.AreM(muestra) * coc
            suelo.arc(capa) = suelo.arc(capa) + suelo.ArcM(muestra) * coc
            suelo.mo(capa) = suelo.mo(capa) + suelo.moM(muestra) * coc
        End If
        ' Any pedotransfer value other than 0 or 1 fills only these five properties.
        suelo.cce(capa) = suelo.cce(capa) + suelo.cceM(muestra) * coc
        suelo.dapcc(capa) = suelo.dapcc(capa) + suelo.dapccM(muestra) * coc
        suelo.ped(capa) = suelo.ped(capa) + suelo.PedM(muestra) * coc
        suelo.yeso(capa) = suelo.yeso(capa) + suelo.yesoM(muestra) * coc
        suelo.log_pCO2(capa) = suelo.log_pCO2(capa) + suelo.log_pCO2M(muestra) * coc
    End Sub
    Public Sub PROF_CAPAS()
        base = 0
        suelo.profcapa(0) = base
        For capa = 1 To capas_disc
            ' Cumulative sums give layer i a bottom of about i × gros_capa; rounding can make this
            ' differ slightly from an exact multiple.
            suelo.profcapa(capa) = suelo.profcapa(capa - 1) + gros_capa
        Next capa
    End Sub
    Public Sub VOLAGUA_CAPAS()
        For capa = 1 To capas_disc    ' el volumen total de agua de la capa (volagua) hasta repartir el máximo de agua aprovechable en 4 subcapas
            For mes = 1 To 12
                ' Total water in the layer: available reserve plus the water held below the lower
                ' limit used in remax.
                volagua(mes, capa) = reserva(mes, capa) + 10 * suelo.evap_lim(capa) * suelo.Hvpm(capa) * (1 - 0.01 * suelo.ped(capa)) * gros_capa
            Next mes
            ' Month 0 copies December so January can look up the previous month.
            volagua(0, capa) = volagua(12, capa)

        Next capa

    End Sub

    Public Function TEXTURAL(ByRef are As Double, ByRef arc As Double) As String
        ' Classes come from clay and sand only; silt is the remainder, so a sum of sand and clay
        ' under 60 means over 40 percent silt. Example: sand 30, clay 25 falls in the 20–27 band
        ' with sum 55, giving "Franco".
        Select Case arc
            Case Is >= 40
                If are <= 45 Then
                    If are + arc < 60 Then
                        TEXTURAL = "Arcillo limoso"
                    Else
                        TEXTURAL = "Arcilloso"
                    End If
                Else
                    TEXTURAL = "Arcillo arenoso"
                End If
            ' This compares arc with (40 And (arc >= 35)), which is 40 when arc >= 35 and 0
            ' otherwise, so for non-negative clay it matches only 35 to below 40; the next two
            ' bands work the same way.
            Case Is < 40 And arc >= 35
                If are <= 45 Then
                    If are <= 20 Then
                        TEXTURAL = "Franco arcillo limoso"
                    Else
                        TEXTURAL = "Franco arcilloso"
                    End If
                Else
                    TEXTURAL = "Arcillo arenoso"
                End If
            Case Is < 35 And arc >= 27
                If are <= 45 Then
                    If are <= 20 Then
                        TEXTURAL = "Franco arcillo limoso"
                    Else
                        TEXTURAL = "Franco arcilloso"
                    End If
                Else
                    TEXTURAL = "Franco arcillo arenoso"
                End If
            Case Is < 27 And arc >= 20
                ' A sum of sand and clay of at most 72 means at least 28 percent silt.
                If are + arc <= 72 Then
                    If are + arc <= 50 Then
                        TEXTURAL = "Franco limoso"
                    Else
                        TEXTURAL = "Franco"
                    End If
                Else
                    TEXTURAL = "Franco arcillo arenoso"
                End If
            Case Is < 20 And arc >= 12
                If are - arc <= 70 Then
                    If are <= 52 Then
                        If are + arc <= 50 Then
                            TEXTURAL = "Franco limoso"
                        Else
                            TEXTURAL = "Franco"
                        End If
                    Else
                        TEXTURAL = "Franco arenoso"
                    End If
                Else
                    TEXTURAL = "Areno francoso"
                End If


            Case Is < 12 And arc >= 7
                ' These sand–clay combinations split the low-clay triangle into sand, loamy sand
                ' and the loams.
                If are - 0.5 * arc <= 85 Then
                    If are - arc <= 70 Then
                        If are <= 52 Then
                            If are + arc <= 50 Then
                                If are + arc <= 20 Then
                                    TEXTURAL = "Limoso"
                                Else
                                    TEXTURAL = "Franco limoso"
                                End If

                            Else
                                TEXTURAL = "Franco"
                            End If
                        Else
                            TEXTURAL = "Franco arenoso"
                        End If
                    Else
                        TEXTURAL = "Areno francoso"
                    End If
                Else
                    TEXTURAL = "Arenoso"
                End If


            Case Is < 7
                If are - 0.5 * arc <= 85 Then
                    If are - arc <= 70 Then
                        If are + arc <= 50 Then
                            If are + arc <= 20 Then
                                TEXTURAL = "Limoso"
                            Else
                                TEXTURAL = "Franco limoso"
                            End If
                        Else
                            TEXTURAL = "Franco arenoso"
                        End If
                    Else
                        TEXTURAL = "Areno francoso"
                    End If
                Else
                    TEXTURAL = "Arenoso"
                End If


        End Select


    End Function


    Public Function HVOLSaxton(ByRef arc As Double, ByRef are As Double, ByRef pmatric As Double) As Double
        ' Parameters a and b of a power-law retention curve, pmatric = a · θ^b, computed from clay
        ' and sand.
        Dim a As Double = 100 * Math.Exp(-4.396 - 0.0715 * arc - 0.0004888000000000001 * (are ^ 2) - 4.2850000000000005E-05 * arc * (are ^ 2))
        Dim b As Double = -3.14 - 0.00222 * (arc ^ 2) - 3.4840000000000005E-05 * arc * (are ^ 2)

        ' Solves that curve for the water content θ at the given matric potential.
        HVOLSaxton = (pmatric / a) ^ (1 / b)

    End Function

    Public Function HSATSaxton(ByRef arc As Double, ByRef are As Double) As Double
        ' Math.Log is the natural logarithm, so clay must be above 0; at 0 it gives negative
        ' infinity.
        HSATSaxton = 0.332 - 0.0007251000000000001 * are + 0.0554159757756 * Math.Log(arc)
    End Function
    Public Function HVOLVBBV(ByRef arc As Double, ByRef are As Double, ByRef cce As Double, ByRef punto As String) As Double
        Dim HV As Double
        ' The text must match exactly, accents included; any other text leaves HV at 0.
        Select Case punto
            Case "saturación"
                HV = 52.109 - 0.207 * are + 0.201 * arc
            Case "capacidad de campo"
                HV = 48.54 - 0.175 * are - 0.127 * cce
            Case "punto de marchitez"
                HV = 27.745 - 0.306 * are
        End Select
        ' The regressions give percent; 0.01 turns them into a fraction.
        HVOLVBBV = 0.01 * HV
    End Function
    Public Function HGRAVBBV(ByRef arc As Double, ByRef are As Double, ByRef mos As Double, ByRef cce As Double, ByRef punto As String) As Double
        Dim HG As Double
        ' Only saturation and field capacity are defined here; any other text gives 0.
        Select Case punto
            Case "saturación"
                HG = 33.189 + 0.534 * arc - 0.289 * are
            Case "capacidad de campo"
                HG = 28.815 + 0.161 * arc + 1.867 * mos - 0.135 * are - 0.097 * cce
        End Select
        HGRAVBBV = 0.01 * HG
    End Function


    Public Function VAD(ByRef arc As Double, ByRef lim As Double, ByRef are As Double, ByRef bulkdens As Double, ByRef prof As Double) As Double
        ' Depth times bulk density times a texture-weighted linear term, scaled by 1/10; e.g. clay
        ' 20, silt 40, sand 40, depth 30, density 1.4 gives 30 × 1.4 × 8.912 / 10 ≈ 37.4.
        VAD = prof * bulkdens * (0.178 * arc + 0.06 * lim + 0.0083 * are + 2.62) / 10
    End Function



End Module
