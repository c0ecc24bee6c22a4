Option Strict Off
Option Explicit On

Module Module3
    Public cultivo() As fichacultivo
    Public Structure fichacultivo
        Public nombre As String 'nombre corto del cultivo.
        Public fecha_siembra As String 'DD/MM/AA
        Public dia_siembra As Short
        Public mes_siembra As Short
        Public fecha_cosecha As String 'DD/MM/AA
        Public dia_cosecha As Short
        Public mes_cosecha As Short
        <VBFixedArray(4)> Public Kcbetapa() As Double 'coeficiente basal medio de cada etapa
        <VBFixedArray(4)> Public frac_cult() As Double 'fraccion media de la vida del cultivo que dura cada etapa.
        Public duracion As Short 'duracion media, en dias, del cultivo.
        <VBFixedArray(4)> Public etapa_frac() As Double 'fraccion del ciclo de cultivo R que cada etapa de desarrollo ocupa
        <VBFixedArray(4)> Public etapa_dias() As Short 'duracion en dias de cada una de las etapas de desarrollo del cultivo.
        <VBFixedArray(5)> Public diadesarrollo() As Short 'dia del año en que comienza cada nueva etapa  de desarrollo del cultivo.
        Public prof_max As Double
        Public as_max As Double
        '    Coeficiente de los valores   a,b,c,d,e,f,g.
        '               rvol(4)
        '       f= __________    siendo Rvol(4)=Rvol(0)   y  As=As(0)
        '          10*asmax
        '
        '               rfre(4)
        '       g= __________    siendo Rfre(4)= Rfre(0)  y  a0=a00
        '          10*a00
        <VBFixedArray(4)> Public rvol() As Double
        <VBFixedArray(4)> Public rfre() As Double
        ''' <summary>
        ''' The fixed-size attributes do not allocate the arrays, so Initialize must run before any
        ''' field is indexed. It gives entries 0 to 4, and 0 to 5 for diadesarrollo.
        ''' </summary>
        Public Sub Initialize()
            ReDim Kcbetapa(4)
            ReDim frac_cult(4)
            ReDim etapa_frac(4)
            ReDim etapa_dias(4)
            ReDim diadesarrollo(5)
            ReDim rvol(4)
            ReDim rfre(4)
        End Sub
    End Structure

    Public Structure fichariego
        Public ref As String
        <VBFixedArray(12)> Public frer() As Double 'lámina de riego neto que se aplica en cada ciclo de riego determinado. (mm)
        <VBFixedArray(12)> Public vol() As Double 'volumen total de agua que se aplica en un ciclo de cultivo determinado. (%
        Public vol_anual As Double
        Public fw As Double 'fraccion de suelo mojado.
        ''' <summary>
        ''' Entries 0 to 12; the monthly routines only use 1 to 12.
        ''' </summary>
        Public Sub Initialize()
            ReDim frer(12)
            ReDim vol(12)
        End Sub
    End Structure
    Public riego As fichariego

    '  Coeficiente Kcb (12) correspondiente al ciclo de cultivo y mes i.
    Public Kcb(12) As Double

    '  Coeficiente KCB*(12) modificado por la cobertura del suelo, correspondiente al ciclo
    '  de cultivo y mes i.
    Public Kcb_AS(12) As Double

    '  Coeficiente KCB**(12) modificado por la cobertura del suelo y con factor de estres
    '  correspondiente al ciclo de cultivo y mes i.
    Public Kcb_AS_Ks(12) As Double

    '  Coeficiente Ke(12) correspondiente al ciclo de cultivo y mes i.
    Public Ke(12) As Double

    '  Coeficiente total que incluye las distintas fuentes de evapotranspiración, correspondiente
    '  al ciclo de cultivo y mes i.
    Public Kc(12) As Double

    Public Kemax(12) As Double

    '  ks(3) valor del coeficiente Ks para la etapa siguiente en sucesión.
    Public Kedia(3) As Double

    '  kp(3,12) adelgazamiento del agua evaporable en el suelo.
    Public kp(3, 12) As Double

    '  dpr(12) asumiendo que no hay escorrentía, la profundidad de agua penetrada en
    '  el suelo por cada Ciclo de riego.
    Public dPR(12) As Double

    Public etapa_frac(4) As Double

    '  Profundidades medias de la rizosfera a lo largo del periodo de crecimiento radicular.
    Public prof_planta(2) As Short

    '  ASom.- Porcentaje de cobertura de la parcela mediana al final de cada
    '         etapa de cultivo determinada.
    '  ASol.- Porcentaje de suelo descubierto de la parcela mediana. Es 1 - ASom.
    '  Amoj= Porcentaje de suelo de cultivo mojado
    Public ASom(12) As Double 'ASom(0 = as_max..) 
    Public ASol(12) As Double 'ASol(0 = as_max..) 
    Public AMoj(12) As Double

    Public frac_cult(12) As Double

    Public Sub DIAS_ETAPA(ByRef crop As Short)
        'SUBRUTINA PARA EL CÁLCULO DE LAS DURACIONES MEDIAS, EN DIAS, DE CADA
        '        UNA DE LAS ETAPAS DE DESARROLLO DEL RESPECTIVO CICLO DE CULTIVO.
        'CUALQUIERA QUE SEA EL CULTIVO ESTUDIADO LA DURACIÓN TOTAL EN DÍAS
        'DEL CICLO DE CULTIVO VENDRÁ EXPRESADA POR LA EXPRESIÓN:
        '    DURACIÓN DE LA ETAPA 1  de CRECIMIENTO RADICULAR
        '  + DURACIÓN DE LA ETAPA 2  de PERIODO AFECTADO
        '  + DURACIÓN DE LA ETAPA 3  de DESARROLLO ACTIVO
        '  + DURACIÓN DE LA ETAPA 4  de MADURACIÓN
        '    * EL NÚMERO DE DÍAS DEL CICLO DEBE SER UN VALOR MEDIO INTEGRO
        'SI EXISTE DIFERENCIA ENTRE ESTA SUMA DE DIAS Y LA DURACION INICIALMENTE
        'PREVISTA PARA EL CPO EN CUESTIÓN, ESTA DIFERENCIA SE COMPENSA RESTANDO
        'UN DIA A LA ETAPA 1 O SUMANDO OTRO A LA ETAPA 4.
        testduracion = 0
        For i = 1 To 4
            ' Math.Round with no digits rounds halves to even: 0.25 of 90 days gives 22.5, stored
            ' as 22, while 0.35 of 90 gives 31.5, stored as 32.
            cultivo(crop).etapa_dias(i) = CShort(System.Math.Round(cultivo(crop).etapa_frac(i) * cultivo(crop).duracion, 0))
            testduracion = testduracion + cultivo(crop).etapa_dias(i)
        Next
        ' Only one day is moved, whatever the size of the difference, so the stage sum can still
        ' differ from duracion when several stages round the same way.
        diferencia = testduracion - cultivo(crop).duracion
        If (diferencia > 0) Then cultivo(crop).etapa_dias(1) = cultivo(crop).etapa_dias(1) - 1
        If (diferencia < 0) Then cultivo(crop).etapa_dias(4) = cultivo(crop).etapa_dias(4) + 1
    End Sub

    Public Sub DIA_COMIENZO_ETAPA()
        'SUBRUTINA PARA EL CÁLCULO DE LOS SUCESIVOS DÍAS DEL AÑO EN QUE COMIENZA
        ' CADA NUEVA ETAPA DE DESARROLLO DE UN DETERMINADO CULTIVO.
        For cult = 1 To Ncult
            ' Stage 1 starts one day before the value DIAJULIANO returns for the sowing date.
            ' Entries 2 to 5 follow by adding the stage lengths, so entry 5 marks the end of stage
            ' 4.
            cultivo(cult).diadesarrollo(1) = DIAJULIANO(cultivo(cult).dia_siembra, cultivo(cult).mes_siembra) - 1 'DÍA DEL AÑO AL COMIENZO DEL PERÍODO DE CRECIMIENTO RADICULAR
            For periodo = 2 To 5
                cultivo(cult).diadesarrollo(periodo) = cultivo(cult).diadesarrollo(periodo - 1) + cultivo(cult).etapa_dias(periodo - 1)
                ' Day numbers wrap into the next year by subtracting 365 once: a stage starting on
                ' day 350 that lasts 30 days gives 380, stored as 15. Leap years are not counted.
                If cultivo(cult).diadesarrollo(periodo) > 365 Then cultivo(cult).diadesarrollo(periodo) = cultivo(cult).diadesarrollo(periodo) - 365
            Next
        Next
    End Sub

    Public Sub PRIMER_DIA_DESARROLLO()
        'SUBRUTINA PARA LA DETERMINACIÓN, PARA CADA POSIBLE CICLO DE CULTIVO,
        ' DEL PRIMER DIA PIVOTE, ES DECIR EL DÍA PROBABLE DE COMIENZO DEL DESARROLLO DE
        ' CADA CULTIVO PARA EL PUNTO O SECTOR DE LA PARCELA QUE RECIBE EN PRIMER
        ' LUGAR EL AGUA DE RIEGO. DICHO SECTOR ES EL MAS PRÓXIMO AL DEPÓSITO DE AGUA
        ' DE LA CANALETA DE RIEGO PREVIO A CADA RIEGO (EXCEPTO EN LA NORIA, QUE LO
        ' ES EL PUNTO O SECTOR CON ELEVACIÓN MÁS ALTA) O BIEN EN CUALQUIERA DE LOS
        ' PUNTOS DONDE HAY RAMIFICACIONES EN LA RED DE RIEGO MEDIO.

        For cult = 1 To Ncult
            ' Stage 0 gets a zero basal coefficient, so it adds nothing to Kcb in
            ' COEF_BASAL_MENS_ANUALES_II.
            cultivo(cult).Kcbetapa(0) = 0
        Next
        ' Salir is a module variable and must be cleared here. A True left from an earlier call
        ' would end the scan after the first crop.
        Salir = False
        periodopeq = 1
        cultpeq = 1

        'ASIGNACIÓN DE LAS VARIABLES UTILIZADAS A CONTINUACIÓN
        For cult = Ncult To 1 Step -1
            For periodo = 5 To 1 Step -1
                If cultivo(cult).diadesarrollo(periodo) <= cultivo(cultpeq).diadesarrollo(periodopeq) Then
                    periodopeq = periodo
                    cultpeq = cult
                Else
                    Salir = True
                    Exit For
                End If
            Next
            If Salir = True Then Exit For
        Next
    End Sub

    Public Sub COEF_BASAL_MENS_ANUALES_II()
        'SUBRUTINA PARA EL CALCULO DE LOS COEFICIENTES MEDIOS MENSUALES
        ' DE CULTIVO POTENCIAL O ESTANDAR CORRESPONDIENTE A CADA UNO DE
        ' LOS CULTIVOS CONSIDERADOS EN EL PROBLEMA
        '--------------------------------------------------------------------------------
        'Esta subrutina realiza los cálculos de los coeficientes basales de cultivo
        'potencial, medios mensuales, para un rPr. de parcela mediana.
        '--------------------------------------------------------------------------------
        For mes = 1 To 12
            Kcb(mes) = 0
        Next

        For mes = 1 To 12
            For cult = 1 To Ncult
                ' part is read with the stage index plus one, so stages 0 to 4 use its entries 1
                ' to 5.
                For periodo = 0 To 4
                    Kcb(mes) = Kcb(mes) + cultivo(cult).Kcbetapa(periodo) * part(mes, periodo + 1, cult)
                Next
            Next
        Next
    End Sub

    Public Sub RIEGO_MENS_ANUALES()
        'SUBRUTINA PARA EL CÁLCULO DE LAS NECESIDADES MENSUALES DE LOS DIVERSOS
        'CULTIVOS DERIVADAS, NO TANSOLO DE LAS NECESIDADES PROPIAS DE CADA CULTIVO
        'CONSIDERADO SINO TAMBIÉN DE LA PROPORCION QUE OCUPA CADA CULTIVO EN EL
        'AÑO AGRÍCOLA Y LAS FECHAS DE COMIENZO QUE REGISTRA EL RESPECTIVO CICLO
        For mes = 1 To 12
            riego.vol(mes) = 0
            riego.frer(mes) = 0
        Next

        For mes = 1 To 12
            For cult = 1 To Ncult
                For periodo = 1 To 4
                    ' Each stage's amount is spread over its days and scaled by the month length.
                    ' etapa_dias must already be set by DIAS_ETAPA and be nonzero, since a zero
                    ' stage length gives Infinity or NaN in this Double division.
                    riego.vol(mes) = riego.vol(mes) + cultivo(cult).rvol(periodo) * part(mes, periodo + 1, cult) * duracionmes(mes) / cultivo(cult).etapa_dias(periodo)
                    riego.frer(mes) = riego.frer(mes) + cultivo(cult).rfre(periodo) * part(mes, periodo + 1, cult) * duracionmes(mes) / cultivo(cult).etapa_dias(periodo)
                Next
            Next
            ' Only the monthly depth is rounded to whole millimetres, and only after all crops are
            ' summed. vol keeps its fractions.
            riego.frer(mes) = System.Math.Round(riego.frer(mes), 0)
        Next
    End Sub

    Public Sub FRACCION_DIAS_CULT_MENS()
        'SUBRUTINA PARA EL CÁLCULO DE LAS DISTINTAS FRACCUNES QUE REPRESENTA EL
        'NUMERO DE DÍAS MENSUALES QUE OCUPA CADA CULTIVO REFERIDAS AL NÚMERO
        'TOTAL DE DÍAS DEL AÑO.

        For mes = 1 To 12
            frac_cult(mes) = 0
        Next

        For mes = 1 To 12
            For cult = 1 To Ncult
                For periodo = 0 To 4
                    frac_cult(mes) = frac_cult(mes) + cultivo(cult).frac_cult(periodo) * part(mes, periodo + 1, cult)
                Next
            Next
        Next
    End Sub

    Public Sub COEF_MAX()
        'SUBRUTINA PARA LA DETERMINACIÓN DEL VALOR MÁXIMO MENSUAL ANUAL DEL
        'COEFICIENTE BASAL DE TRANSPIRACION CONSIDERADO
        '-------------------------------------------------------------------------
        '   En esta rutina se busca entre todos los coeficientes mensuales anuales
        '   basales de transpiración (Valor medio entre los obtenidos atendiendo
        '   al tamaño de los cultivos presentes en el sector mas ventajoso) aquel
        '   que tenga un valor superior.
        '-------------------------------------------------------------------------
        Kcbmax = Kcb(1)
        For mes = 2 To 12
            If Kcb(mes) > Kcbmax Then Kcbmax = Kcb(mes)
        Next
    End Sub

    Public Sub COEF_SUELO_MENS()
        COEF_MAX()

        'COEFICIENTES KEDIA CORRESPONDIENTES A CADA PERIODO
        For dia = 0 To 3
            ' Gives about 1.086, 0.722, 0.480 and 0.319 for days 0 to 3.
            Kedia(dia) = System.Math.Exp(0.0822 - 0.4082 * dia)
        Next


        For mes = 1 To 12
            ' kp is reset to 1 on every call because the steps below only lower entries. Without
            ' the reset, zeros from a previous call would persist.
            For dia = 1 To 3 'inicializacion de los coeficientes de adelgazamiento
                kp(dia, mes) = 1 'igualandose a 1.
            Next
        Next


        For mes = 1 To 12
            dPR(mes) = riego.frer(mes) + clima.frell(mes)
        Next


        ' The full value 1 applies up to 7.5 mm. kp3 falls linearly to 0 at 10 mm, then kp2 to 0
        ' at 15 mm, then kp1 to 0 at 30 mm; for example, 12 mm gives kp3 0 and kp2 0.6. Above 30
        ' mm kp1 stays at 0.
        For mes = 1 To 12
            'Calculo del coeficiente de adelgazamiento kp3 y kp2
            If (dPR(mes) > 7.5 And dPR(mes) <= 10) Then kp(3, mes) = (10 - dPR(mes)) / 2.5
            If (dPR(mes) > 10 And dPR(mes) <= 15) Then
                kp(3, mes) = 0
                kp(2, mes) = (15 - dPR(mes)) / 5
            End If
            If (dPR(mes) > 15) Then
                kp(3, mes) = 0
                kp(2, mes) = 0
                kp(1, mes) = System.Math.Max(0, (30 - dPR(mes)) / 15)
            End If
        Next


        'Se calcula aqui el Ke medio mensual de cada cultivo.


        For mes = 1 To 12 'Inicializando Ke a cero
            Ke(mes) = 0
        Next


        For mes = 1 To 12 'Comenzando el calculo de los Ke mensuales de cada cultivo
            ' Months with no water keep Ke at 0 and leave Kemax, ASol and AMoj at whatever they
            ' held before.
            If dPR(mes) <> 0 Then
                ' With dPR of 12 mm this is 1.086 + 0.722 + 0.6 * 0.480 + 0, about 2.10.
                Kemax(mes) = Kedia(0) + kp(1, mes) * Kedia(1) + kp(2, mes) * Kedia(2) + kp(3, mes) * Kedia(3)
                ASol(mes) = 1 - ASom(mes)
                ' Wetted fraction per day of the month: fw 0.5, frer 20 and frell 10 over 30 days
                ' give (10 + 10) / 30, about 0.67.
                AMoj(mes) = (riego.fw * riego.frer(mes) + clima.frell(mes)) / duracionmes(mes)
                Ke(mes) = ASol(mes) * AMoj(mes) * Kemax(mes)
            End If
        Next
    End Sub

    Public Function duracionmes(ByRef mes As Short) As Short
        'CALCULO DE LA DURACION DIARIA DE CADA MES
        Dim duracion As Object
        duracion = New Object() {"31", "28", "31", "30", "31", "30", "31", "31", "30", "31", "30", "31"}
        ' The strings are converted to Short by late binding under Option Strict Off. February
        ' always has 28 days, and mes outside 1 to 12 throws an index error.
        duracionmes = duracion(mes - 1)
    End Function

    Public Function finmes(ByRef mes As Short) As Short
        'CALCULO DEL DIA JULIANO DEL ULTIMO DIA DE CADA MES
        finmes = DIAJULIANO(0, mes + 1)
    End Function
    '------------------------------------------------------------------
    ' VARIABLES Y ESTRUCTURAS CORRESPONDIENTES AL ARCHIVO DE ENTRADA
    '------------------------------------------------------------------

    '  Cultivo.- Índice numérico alfanumérico (NNNNNNNN) desde el principio del sistema al fin del mismo.
    Public cult As Short
    Public cultpeq As Short
    Public periodo As Short
    Public periodopeq As Short
    Public dia As Short

    '  Kcbetapa(4) coeficiente basal medio que tendría que presentarse para el cultivo
    '              bajo un desarrollo estándar (Condiciones meteorológicas en cada año
    '              semihúmedas; mayor eficiencia de producción,... etc.) (adimensional)
    Public Kcbetapa() As Double
    Public Kcbmax As Double
    Public Kmax As Double
    Public rvoltot As Double
    Public rvolfrac() As Double
    Public rfretot As Double
    Public rfrefrac() As Double
    ''' <summary>
    ''' The loop counters mes, cult, periodo and dia are shared module variables, so a
    ''' routine called from inside one of these loops changes the caller's counter. COEF_MAX, for
    ''' example, leaves mes at 13.
    ''' </summary>
    Public mes As Short
    Public diferencia As Short

    Public testduracion As Short
    Public Salir As Boolean
    Public diabase As Short
    Public contador As Short
    Public crop_info() As String
    Public Ncult As Short

    Public AS_suelo As Double '(%)
    Public AS_suelo_sup As Double '(%)
    Public AS_marco_sup As Double 'area media de marco de plantación cubierta por cada cultivo en función del tipo de riego (%)

    'Variables modificadas para calcular periodos reales
    Public plant_date As String
End Module
