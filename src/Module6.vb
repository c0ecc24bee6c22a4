''' <summary>
''' Computes the equilibrium chemistry of a soil solution from irrigation water analyses: it scales
''' water concentrations into the solution, solves ion pairing, ionic strength and carbonate
''' speciation, lets calcite and gypsum precipitate or dissolve, and reports pH, log activities,
''' conductivity and SAR. Everything passes through shared module state. ANALITICA_AGUA_ANUAL
''' averages CTmens and alcmens into CT and alcalinidad. ANALITICA_AGUA_X_FACTOR or its monthly
''' variant then loads ion(3..9).Ctotal, Alk, CaCO3s and CaSO4s, and PRESION_PARCIAL_CO2 sets pCO2;
''' MODQUIM reads all of these. MACHEPS must run before MODQUIM, because eps is the tolerance of
''' every loop and of RAIZ, and the global sol picks the case in each selector.
''' </summary>
Module Module6
    Public ix As Short
    Public ion(12) As fichaion
    Public parion(24) As fichaion 'coeficientes de actividad de los pares osmóticos.
    Public K(30) As fichaconstante
    ''' <summary>
    ''' Pass counters for MODQUIM's nested loops: iter(1) gypsum, iter(2) calcite, iter(3) ionic
    ''' strength, iter(4) free concentrations; each is reset to 0 where its loop begins.
    ''' </summary>
    Public iter(4) As Short
    Public cce_anual(1, 6) As Double  'carbonatos presentes
    Public Dcce_anual(6) As Double  'Error debido al empleo del método de la bisección en CCE
    Public yeso_anual(1, 6) As Double  'yeso presente
    Public yeso_mensual(12, 6) As Double  'yeso presente mensualizado
    Public Dyeso_anual(6) As Double  'error producido por el método de bisección en algoritmo RM2
    'variables que modifican carbonatos y yeso
    Public Alk As Double
    Public h As Double, hini As Double, pH As Double, pCO2 As Double
    Public FI As Double, FInew As Double
    Public CaT As Double, valor As Double, eaI As Double, eaHO As Double, eaCacalc As Double, eaCayeso As Double
    ''' <summary>
    ''' eps is filled by MACHEPS and serves as the percent tolerance in MODQUIM and RAIZ; cte is
    ''' reused by MODQUIM for the combined calcite constant.
    ''' </summary>
    Public pcicalcita As Double, pciyeso As Double, eps As Double, cte As Double, xcac As Double, ycay As Double
    ''' <summary>
    ''' Solid calcite and gypsum still present in the solution; MODQUIM adds to them on
    ''' precipitation and caps dissolution at what remains, so they do not go below zero.
    ''' </summary>
    Public CaCO3s As Double, CaSO4s As Double
    ''' <summary>
    ''' Linear conductivity model: MODQUIM sets valor to especifica plus incremento times the sum,
    ''' over free ions and pairs, of charge × conductividad × 1000 × free concentration.
    ''' </summary>
    Public Structure ecuacionEC
        Public valor As Double  'valor de la conductividad eléctrica en dS/m
        Public especifica As Double
        Public incremento As Double
    End Structure
    ''' <summary>
    ''' Ktermo is 10^logKtermo, or 0 when logKtermo is 0; Kaparente is Ktermo corrected by activity
    ''' coefficients so it can be applied to concentrations.
    ''' </summary>
    Public Structure fichaconstante
        Public logKtermo As Double
        Public Ktermo As Double
        Public Kaparente As Double
    End Structure
    ''' <summary>
    ''' Ctotal is the total concentration (CT divided by 1000) and Cespecie the free part left after
    ''' pairing; Cespnew is a candidate free value and ea its percent change per sweep; logact is
    ''' log10 of the activity. carga and conductividad must already be set when MODQUIM runs.
    ''' </summary>
    Public Structure fichaion
        Public Ctotal As Double
        Public Cespecie As Double
        Public Cespnew As Double
        Public carga As Double
        Public coefact As Double
        Public logact As Double
        Public conductividad As Double
        Public ea As Double
    End Structure
    Public ECmed As ecuacionEC
    Public EC As Double, SAR As Double, HO As Double
    Public CT(9) As Double  'concentraciones totales de los iones (mmol/l), teniendo en cuenta riego y participación...
    Public CTmens(12, 9) As Double  'concentraciones totales de los iones (mmol/l), uno por mes...
    Public alcmens(12) As Double  'alcalinidad uno por mes
    'de la cc en cada parcela y epoca.
    Public leer As String
    Public paiCaCO3 As Double
    Public carbonato As Double 'Cantidad de CaCO3 a añadir en el cc (mol)
    Public yeso As Double 'Cantidad de yeso a añadir (mol) correspondiente a qsyeso
    Public alcalinidad As Double  'alcalinidad total (meq/l)
    Public Afree(3) As Double
    Public Const Myeso As Double = 172.1656 'masa molecular del yeso
    Public Const Mcalc As Double = 100.0869 ' Masa molecular del calcario

    ''' <summary>
    ''' Sol 1 to 3 use one profile-wide log10 pCO2, and sol 4 to 6 use the value of layer
    ''' capas_factor_cc; any other sol leaves pCO2 unchanged. Must run before MODQUIM.
    ''' </summary>
    Public Sub PRESION_PARCIAL_CO2()

        Select Case sol
            Case 1
                pCO2 = 10 ^ log_pCO2prom
            Case 2
                pCO2 = 10 ^ log_pCO2prom
            Case 3
                pCO2 = 10 ^ log_pCO2prom
            Case 4
                pCO2 = 10 ^ suelo.log_pCO2(capas_factor_cc)
            Case 5
                pCO2 = 10 ^ suelo.log_pCO2(capas_factor_cc)
            Case 6
                pCO2 = 10 ^ suelo.log_pCO2(capas_factor_cc)
        End Select

    End Sub

    ''' <summary>
    ''' Volume-weighted annual mean of the monthly analyses for ions 3 to 9 and for alkalinity. For
    ''' example, volumes 100 and 300 with concentrations 2 and 4 and vol_anual 400 give
    ''' (200+1200)/400 = 3.5.
    ''' </summary>
    Public Sub ANALITICA_AGUA_ANUAL()

        For i = 3 To 9
            CT(i) = 0

            For mes = 1 To 12
                CT(i) = CT(i) + CTmens(mes, i) * riego.vol(mes)
            Next mes
            ' With zero annual volume the division is skipped and CT keeps the unnormalised
            ' weighted sum.
            If riego.vol_anual <> 0 Then
                CT(i) = CT(i) / riego.vol_anual
            End If

        Next i
        alcalinidad = 0
        For mes = 1 To 12
            alcalinidad = alcalinidad + alcmens(mes) * riego.vol(mes)
        Next mes
        If riego.vol_anual <> 0 Then
            alcalinidad = alcalinidad / riego.vol_anual
        End If

    End Sub
    ''' <summary>
    ''' Picks the gravimetric water content for the solution type, then scales the annual water into
    ''' that solution. Any sol outside 1 to 6 keeps the previous Hg_sol_sim.
    ''' </summary>
    Public Sub ANALITICA_AGUA_X_FACTOR()

        Select Case sol
            Case 1
                Hg_sol_sim = Hvhum_camp / dens_ap_cc
            Case 2
                Hg_sol_sim = Hgcap_camp
            Case 3
                Hg_sol_sim = Hgsaturacion
            Case 4
                Hg_sol_sim = Hvhum_camp / dens_ap_cc
            Case 5
                Hg_sol_sim = suelo.Hvcc(capas_factor_cc) / suelo.dapcc(capas_factor_cc)
            Case 6
                Hg_sol_sim = suelo.Hgsat(capas_factor_cc)
        End Select

        ' The same factor multiplies each ion 3 to 9 and the alkalinity.
        factor = factorconc(sol)
        cce_anual(0, sol) = carbonato
        yeso_anual(0, sol) = yeso
        ' Converts the added carbonate and gypsum to solid per unit of solution. For example,
        ' carbonato 5 with Hg_sol_sim 0.25 gives 10×5/(0.25×100.0869) ≈ 2.0.
        CaCO3s = 10 * cce_anual(0, sol) / (Hg_sol_sim * Mcalc)
        CaSO4s = 10 * yeso_anual(0, sol) / (Hg_sol_sim * Myeso)
        For i = 3 To 9
            ' Dividing by 1000 turns the mmol/L analysis into the unit MODQUIM works in.
            ion(i).Ctotal = factor * CT(i) / 1000.0#
        Next i
        Alk = factor * alcalinidad / 1000.0#

    End Sub
    ''' <summary>
    ''' mes must be 1 to 12, because mes-1 indexes yeso_mensual.
    ''' </summary>
    Public Sub ANALITICA_AGUA_X_FACTOR_MENSUAL_ION(ByRef mes As Short)

        Select Case sol
            Case 1
                For i = 3 To 10
                    factor_mens(mes, i) = factor_shc_mens(mes, i)
                Next i

            Case 2
                For i = 3 To 10
                    factor_mens(mes, i) = factor_cc_mens(mes, i)
                Next i

            Case 3
                For i = 3 To 10
                    factor_mens(mes, i) = factor_sat_mens(mes, i)
                Next i

            Case 4
                For i = 3 To 10
                    factor_mens(mes, i) = factor_shc(mes, capas_factor_cc, i)
                Next i

            Case 5
                For i = 3 To 10
                    factor_mens(mes, i) = factor_cc(mes, capas_factor_cc, i)
                Next i

            Case 6
                For i = 3 To 10
                    ' Rescales the field-capacity factor by Hvcc/dapcc (gravimetric water at field
                    ' capacity) over Hgsat.
                    factor_mens(mes, i) = factor_cc(mes, capas_factor_cc, i) * suelo.Hvcc(capas_factor_cc) / (suelo.dapcc(capas_factor_cc) * suelo.Hgsat(capas_factor_cc))
                Next i
        End Select

        ' Row 0 receives the added gypsum. Month mes reads row mes-1, so month 1 uses this value
        ' and later months read the previous row.
        yeso_mensual(0, sol) = yeso
        CaCO3s = 10 * carbonato / (Hg_sol_sim * Mcalc)
        CaSO4s = 10 * yeso_mensual(mes - 1, sol) / (Hg_sol_sim * Myeso)

        For i = 3 To 9
            ion(i).Ctotal = factor_mens(mes, i) * CTmens(mes, i) / 1000.0#
        Next i
        Alk = factor_mens(mes, 10) * alcmens(mes) / 1000.0#

    End Sub
    ''' <summary>
    ''' Four nested loops run from the inside out: free concentrations, then ionic strength and
    ''' activity coefficients, then calcite, then gypsum. Each converges on a percent change or
    ''' stops at its pass cap. pH, log activities, EC and SAR follow afterwards.
    ''' </summary>
    Public Sub MODQUIM()
        For i = 1 To 30
            ' A zero log marks an absent reaction, so Ktermo becomes 0 instead of 10^0 = 1 and its
            ' terms vanish from the balances.
            If K(i).logKtermo <> 0 Then
                K(i).Ktermo = 10 ^ K(i).logKtermo
            End If
            If K(i).logKtermo = 0 Then K(i).Ktermo = 0
        Next i
        For i = 3 To 11
            ' Free concentrations start equal to the totals, as if no pairs had formed.
            ion(i).Cespecie = ion(i).Ctotal
        Next i
        iter(1) = 0
        Do
            iter(2) = 0
            Do
                FI = 0
                'calculo de la fuerza iónica
                For i = 3 To 11
                    ' Ionic strength ½Σc·z² is rebuilt from totals on each calcite pass, because
                    ' calcium and alkalinity have changed.
                    FI = FI + 1 / 2 * ion(i).Ctotal * ion(i).carga ^ 2
                Next i
                'Inicio proceso de iteración en coeficientes de actividad
                iter(3) = 0
                Do
                    'Sólo se calculan los coeficientes de actividad de los iones implicados en los sistemas de ecuaciones
                    For i = 1 To 12
                        ion(i).coefact = COEFFACT(FI, ion(i).carga, False, i)
                    Next i
                    'Ión libre
                    For i = 2 To 11
                        ' For ions 2, 10 and 11, the coefficient is multiplied by free/total, so
                        ' that coefficient × total equals the free-ion activity in the apparent
                        ' constants below.
                        If i = 2 Or i = 10 Or i = 11 Then
                            If ion(i).Ctotal <> 0 Then
                                If ion(i).Ctotal <> 0 And ion(i).Cespecie <> 0 Then
                                    ion(i).coefact = ion(i).coefact * ion(i).Cespecie / ion(i).Ctotal
                                End If
                            End If
                        End If
                    Next i
                    For i = 1 To 24
                        parion(i).coefact = COEFFACT(FI, parion(i).carga, True, i)
                    Next i
                    'Cálculo de las constantes de equilibrio aparentes de las reacciones tomadas en cuenta
                    K(1).Kaparente = K(1).Ktermo / (ion(12).coefact) 'H2O-->H+ + OH-
                    K(2).Kaparente = K(2).Ktermo / (ion(1).coefact * ion(2).coefact) 'H2CO3*-->H+ + HCO3-
                    K(3).Kaparente = K(3).Ktermo * (ion(12).coefact) / (ion(10).coefact * ion(1).coefact) ' 'HCO3-+ OH- --> CO3= + H2O
                    K(4).Kaparente = K(4).Ktermo * (ion(10).coefact) / (ion(1).coefact * ion(11).coefact) 'HCO3- +H+ --> H2CO3*
                    If Alk > 0 Then
                        ' Solves Alk·h² − A·h − 2C = 0 for h = ion(1), where A = K2+K1K3pCO2 and C
                        ' = K1K3K4pCO2. This is Alk = ion(2)+ion(10)+2·ion(11), with those three
                        ' written as on the next lines. The positive root is kept.
                        ion(1).Ctotal = (K(2).Kaparente + K(1).Kaparente * K(3).Kaparente * pCO2 + ((K(2).Kaparente + K(1).Kaparente * K(3).Kaparente * pCO2) ^ 2 + 8 * Alk * K(1).Kaparente * K(3).Kaparente * K(4).Kaparente * pCO2) ^ 0.5) / (2 * Alk)
                    End If
                    ' For zero or negative alkalinity the ion(11) term is dropped and h enters
                    ' negatively, giving h² + Alk·h − A = 0. With Alk = 0 this yields h = √A.
                    If Alk <= 0 Then ion(1).Ctotal = 1 / 2 * (-1 * Alk + ((Alk) ^ 2 + 4 * (K(2).Kaparente + K(1).Kaparente * K(3).Kaparente * pCO2)) ^ 0.5)
                    ion(2).Ctotal = K(2).Kaparente / ion(1).Ctotal
                    ion(10).Ctotal = K(1).Kaparente * K(3).Kaparente * pCO2 / ion(1).Ctotal
                    ion(11).Ctotal = K(1).Kaparente * K(3).Kaparente * K(4).Kaparente * pCO2 / ion(1).Ctotal ^ 2
                    For i = 1 To 4
                        ' K(i+6) pairs ion(i+2) with ion(2) into parion(i). K(i+4j+10) pairs
                        ' ion(i+2) with ion(j+7) into parion(i+4j+4); for example, i=2 and j=1
                        ' gives K(16), parion(10), ions 4 and 8.
                        K(i + 6).Kaparente = K(i + 6).Ktermo * ion(i + 2).coefact * ion(2).coefact / parion(i).coefact
                        For j = 0 To 4
                            K(i + 4 * j + 10).Kaparente = K(i + 4 * j + 10).Ktermo * ion(i + 2).coefact * ion(j + 7).coefact / parion(i + 4 * (j + 1)).coefact
                        Next j
                    Next i
                    'Cálculo de las concentraciones libres
                    iter(4) = 0
                    Do
                        ' Mass balance: the total splits into the free ion plus its pairs with
                        ' cations 3 to 6, so free = total/(1+ΣK·free cation).
                        HO = ion(2).Ctotal / (1 + K(7).Kaparente * ion(3).Cespecie + K(8).Kaparente * ion(4).Cespecie + K(9).Kaparente * ion(5).Cespecie + K(10).Kaparente * ion(6).Cespecie)
                        If HO <> 0 Then eaHO = 100 * Math.Abs((HO - ion(2).Cespecie) / HO)
                        ion(2).Cespecie = HO
                        For j = 0 To 4
                            ion(j + 7).Cespnew = ion(j + 7).Ctotal / (1 + K(4 * j + 11).Kaparente * ion(3).Cespecie + K(4 * j + 12).Kaparente * ion(4).Cespecie + K(4 * j + 13).Kaparente * ion(5).Cespecie + K(4 * j + 14).Kaparente * ion(6).Cespecie)
                            If ion(j + 7).Cespnew <> 0 Then
                                ion(j + 7).ea = 100 * Math.Abs((ion(j + 7).Cespnew - ion(j + 7).Cespecie) / ion(j + 7).Cespnew)
                            End If
                            ion(j + 7).Cespecie = ion(j + 7).Cespnew
                        Next j

                        For i = 1 To 4
                            ' Cations are updated from the anion values just computed. For
                            ' example, ion(4) uses K(8), K(12), K(16), K(20), K(24) and K(28).
                            ion(i + 2).Cespecie = ion(i + 2).Ctotal / (1.0# + K(i + 6).Kaparente * ion(2).Cespecie + K(i + 10).Kaparente * ion(7).Cespecie + K(i + 14).Kaparente * ion(8).Cespecie + K(i + 18).Kaparente * ion(9).Cespecie + K(i + 22).Kaparente * ion(10).Cespecie + K(i + 26).Kaparente * ion(11).Cespecie)
                        Next i

                        ' Convergence is judged only on anions 7 to 11, with at most 101 sweeps. A
                        ' zero candidate leaves its earlier ea in place.
                        iter(4) = iter(4) + 1
                    Loop Until (((ion(7).ea <= eps) And (ion(8).ea <= eps) And (ion(9).ea <= eps) And (ion(10).ea <= eps) And (ion(11).ea <= eps)) Or iter(4) > 100)
                    'Cálculo de los pares osmóticos
                    For i = 1 To 4
                        ' Each pair equals its apparent constant times the free cation and free
                        ' anion.
                        parion(i).Cespecie = K(i + 6).Kaparente * ion(i + 2).Cespecie * ion(2).Cespecie
                        For j = 0 To 4
                            parion(i + 4 * j + 4).Cespecie = K(i + 4 * j + 10).Kaparente * ion(i + 2).Cespecie * ion(j + 7).Cespecie
                        Next j
                    Next i
                    'Fuerza iónica libre
                    FInew = 0
                    For i = 3 To 11
                        FInew = FInew + 1.0# / 2.0# * ion(i).Cespecie * ion(i).carga ^ 2
                    Next i
                    For i = 1 To 24
                        FInew = FInew + 1.0# / 2.0# * parion(i).Cespecie * parion(i).carga ^ 2
                    Next i
                    ' Percent change between the ionic strength used for the coefficients and the
                    ' one rebuilt from free ions and pairs. The loop repeats until it is within
                    ' eps or after 101 passes.
                    If FInew <> 0 Then eaI = 100.0# * Math.Abs(((FInew - FI) / FInew))
                    FI = FInew
                    iter(3) = iter(3) + 1
                Loop Until (eaI <= eps Or iter(3) > 100)

                For i = 3 To 11
                    ' After convergence, coefficients for 3 to 9 are also turned into total-based
                    ' values (10 and 11 again), so logact below equals log10(coefficient × total).
                    If ion(i).Ctotal <> 0 And ion(i).Cespecie <> 0 Then ion(i).coefact = ion(i).coefact * ion(i).Cespecie / ion(i).Ctotal
                Next i
                'Precipitación de carbonato cálcico, yeso, dolomita y magnesita
                K(5).Kaparente = K(5).Ktermo / (ion(5).coefact * ion(11).coefact)
                ' Combines the constants so that calcite saturation reads ion(5)·ion(10)² against
                ' cte·pCO2.
                cte = K(1).Kaparente * K(3).Kaparente * K(5).Kaparente / K(4).Kaparente
                pcicalcita = ion(5).Ctotal * ion(10).Ctotal ^ 2

                ' Precipitates when oversaturated; otherwise dissolves only while solid remains.
                ' If neither applies, Exit Do leaves just the calcite loop.
                If pcicalcita > (cte * pCO2) Or CaCO3s > 0 Then
                    If pcicalcita > (cte * pCO2) Then
                        ' Cubic from (Ca − x)(ion(10) − 2x)² = cte·pCO2, solved by RAIZ starting
                        ' at 0.
                        xcac = RAIZ(0, -4, (4 * (ion(5).Ctotal + ion(10).Ctotal)), (-1 * ion(10).Ctotal * (4 * ion(5).Ctotal + ion(10).Ctotal)), (pcicalcita - cte * pCO2), eps, 0)
                        CaT = ion(5).Ctotal - xcac
                        ' Each mole of precipitated CaCO3 removes two equivalents of alkalinity.
                        ' ion(10) is recomputed from Alk on the next pass rather than edited here.
                        Alk = Alk - 2 * xcac
                        CaCO3s = CaCO3s + xcac
                    Else
                        ' Dissolution solves (Ca + x)(ion(10) + 2x)² = cte·pCO2, and x is capped
                        ' at the remaining solid.
                        xcac = RAIZ(0, 4, (4 * (ion(5).Ctotal + ion(10).Ctotal)), (ion(10).Ctotal * (4 * ion(5).Ctotal + ion(10).Ctotal)), (pcicalcita - cte * pCO2), eps, 0)
                        If xcac > CaCO3s Then xcac = CaCO3s
                        CaT = ion(5).Ctotal + xcac
                        Alk = Alk + 2 * xcac
                        CaCO3s = CaCO3s - xcac
                    End If
                    ' If the calcium total is zero, eps+1 stays above the 10000·eps limit, so the
                    ' step does not count as converged.
                    eaCacalc = eps + 1
                    If ion(5).Ctotal <> 0 Then eaCacalc = 100 * Math.Abs((ion(5).Ctotal - CaT) / ion(5).Ctotal)
                    ion(5).Ctotal = CaT
                Else
                    Exit Do
                End If
                iter(2) = iter(2) + 1
            Loop Until eaCacalc < 10000 * eps Or iter(2) > 50

            K(6).Kaparente = K(6).Ktermo / (ion(5).coefact * ion(9).coefact)
            pciyeso = ion(5).Ctotal * ion(9).Ctotal

            If pciyeso > K(6).Kaparente Or CaSO4s > 0 Then
                If pciyeso > K(6).Kaparente Then
                    ' Smaller root of (Ca − y)(SO4 − y) = K6. For example, Ca 0.03, SO4 0.02 and
                    ' K6 0.0005 give y ≈ 0.00209, and 0.02791×0.01791 ≈ 0.0005.
                    ycay = 1 / 2 * (ion(5).Ctotal + ion(9).Ctotal - ((ion(5).Ctotal + ion(9).Ctotal) ^ 2 - 4 * (pciyeso - K(6).Kaparente)) ^ 0.5)
                    CaT = ion(5).Ctotal - ycay
                    ion(9).Ctotal = ion(9).Ctotal - ycay
                    CaSO4s = CaSO4s + ycay
                Else
                    ' Positive root of (Ca + y)(SO4 + y) = K6, capped at the gypsum still present.
                    ycay = 1 / 2 * (-(ion(5).Ctotal + ion(9).Ctotal) + ((ion(5).Ctotal + ion(9).Ctotal) ^ 2 - 4 * (pciyeso - K(6).Kaparente)) ^ 0.5)
                    If ycay > CaSO4s Then ycay = CaSO4s
                    CaT = ion(5).Ctotal + ycay
                    ion(9).Ctotal = ion(9).Ctotal + ycay
                    CaSO4s = CaSO4s - ycay
                End If
                eaCayeso = eps + 1
                If ion(5).Ctotal <> 0 Then eaCayeso = 100 * Math.Abs((ion(5).Ctotal - CaT) / ion(5).Ctotal)
                ion(5).Ctotal = CaT
            Else
                ' Here Exit Do leaves the outer loop and goes straight to the pH step.
                Exit Do
            End If
            ' A gypsum change alters calcium, so the outer loop reruns the calcite loop. It ends
            ' on a change below 100000·eps percent or after 51 passes.
            iter(1) = iter(1) + 1
        Loop Until eaCayeso < 100000 * eps Or iter(1) > 50
        'Cálculo del pH
        ion(12).Ctotal = 1000 * K(1).Kaparente * pCO2
        ' 0.434294481 is 1/ln 10, so this is pH = −log10 of ion(1)'s activity.
        pH = -0.434294481 * Math.Log(ion(1).coefact * ion(1).Ctotal)
        For i = 1 To 12
            ' Entries with a non-positive total keep their previous logact.
            If ion(i).Ctotal > 0 Then ion(i).logact = 0.434294481903252 * Math.Log(ion(i).coefact * ion(i).Ctotal)
        Next i
        'Cálculo de la CE a partir de los iones libres
        ECmed.valor = ECmed.especifica
        For i = 1 To 11
            ECmed.valor = ECmed.valor + ECmed.incremento * ion(i).carga * ion(i).conductividad * 1000 * ion(i).Cespecie 'multiplicamos por 1000 porque la conductividad la daban los ingleses en mS/cm
        Next i
        For i = 1 To 24
            ECmed.valor = ECmed.valor + ECmed.incremento * parion(i).carga * parion(i).conductividad * 1000 * parion(i).Cespecie
        Next i
        'Cálculo del Sodium Absorption Ratio (SAR)
        SAR = 0
        ' 31.6227… is √1000; it gives SAR in mmol/L terms from totals in mol/L. The guard avoids
        ' dividing by zero when both divalent totals are zero.
        If ((ion(5).Ctotal <> 0) Or (ion(6).Ctotal <> 0)) Then SAR = 31.622776601683793 * ion(3).Ctotal / ((ion(5).Ctotal + ion(6).Ctotal) ^ 0.5)

    End Sub
    ''' <summary>
    ''' Damped Newton search for a root of the quartic f. It stops when the step changes x by at
    ''' most tol percent or when |f| ≤ tol.
    ''' </summary>
    Public Function RAIZ(ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef d As Double, ByRef e As Double, ByRef tol As Double, ByRef ini As Double) As Double
        Dim ea As Double
        Dim x As Double
        Dim j As Short, cont As Short

        j = 0
        x = ini
        Do
            cont = 0
            RAIZ = x - f(x, a, b, c, d, e) / df(x, a, b, c, d, e)
            ' Halves the step toward x until |f| decreases. The 32766 cap keeps the Short counter
            ' from overflowing.
            Do While Math.Abs(f(RAIZ, a, b, c, d, e)) >= Math.Abs(f(x, a, b, c, d, e)) And cont < 32766
                RAIZ = (RAIZ + x) / 2
                cont = cont + 1
            Loop
            ' ea is updated only for a nonzero estimate; otherwise the previous ea decides the
            ' stop.
            If RAIZ <> 0 Then ea = Math.Abs((RAIZ - x) / RAIZ) * 100
            x = RAIZ
            j = j + 1
        Loop Until (ea <= tol Or Math.Abs(f(RAIZ, a, b, c, d, e)) <= tol)
    End Function
    Public Function f(ByRef x As Double, ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef d As Double, ByRef e As Double) As Double
        f = a * x ^ 4 + b * x ^ 3 + c * x ^ 2 + d * x + e
    End Function
    Public Function df(ByRef x As Double, ByRef a As Double, ByRef b As Double, ByRef c As Double, ByRef d As Double, ByRef e As Double) As Double
        df = 4 * a * x ^ 3 + 3 * b * x ^ 2 + 2 * c * x + d
    End Function
    ''' <summary>
    ''' Halves eps until 1+eps rounds to 1. With IEEE doubles this ends at eps = 2^-53 and i = 54.
    ''' </summary>
    Public Sub MACHEPS()
        i = 1
        eps = 1
        Do While 1 + eps > 1
            eps = eps / 2
            i = i + 1
        Loop
    End Sub
    ''' <summary>
    ''' Returns 10^cte boxed as Object. Charged species use a Davies-form expression; neutral pairs
    ''' and the neutral free species use polynomials in ionic strength.
    ''' </summary>
    Public Function COEFFACT(ByRef ionic As Double, ByRef carga As Double, ByRef parion As Boolean, ByRef i As Short) As Object
        Dim cte As Double
        If carga = 0 Then
            'pares osmóticos y neutros
            If parion = True Then
                ' Neutral pairs 15, 16, 23 and 24 use their own quadratic; other neutral pairs use
                ' the rational-cubic form.
                If i = 15 Or i = 16 Or i = 23 Or i = 24 Then
                    cte = -0.3 * ionic + 0.033 * ionic ^ 2
                Else
                    cte = -11.7021 * (ionic / (1 + 60.8128 * ionic) - 0.0319 * ionic ^ 2) - 0.044 * ionic ^ 3
                End If
            End If
            If parion = False Then
                'CO2 Aqua
                cte = 0.1 * ionic
            End If
        End If
        ' Example: I = 0.01 and z = 1 give −0.512×(0.1/1.1 − 0.003) ≈ −0.045, so the coefficient
        ' is about 0.90.
        If carga <> 0 Then cte = -0.512 * carga ^ 2 * (ionic ^ 0.5 / (1 + ionic ^ 0.5) - 0.3 * ionic)
        Return 10 ^ cte
    End Function

End Module
