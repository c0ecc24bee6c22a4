Option Strict Off
Option Explicit On
''' <summary>
''' All routines share the module-level arrays below, and every EVT0_* method writes into the same
''' evt0 array (not clima.evt0), so running one method overwrites the results of the previous one.
''' </summary>
Module Module2
	
	' Definición de variables
	
	Public evaptransmed As Double ' Evapotranspiración media mensual
	Public insolamed As Double ' Insolación media mensual
	Public radiacionmed As Double ' Radiacion media mensual
	
	' VARIABLES ORIGINALES ##########################################
	
	'Climatología
	
	Public lluviatot As Double ' Lluvia total anual
	Public tempermed As Double ' Temperatura media anual
	Public tempermax As Double ' Temperatura media de las màximas anual
	Public tempermin As Double ' Temperatura media de las mínimas anual
	
	Public humedmax As Double ' Humedad relativa media de las máximas anual
	Public humedmin As Double ' Humedad relativa media de las mínimas anual
	Public humedmed As Double ' Humedad relativa media anual
	
	Public viento As Double ' Indica el viento en la estación
	
	Public radiaciomed As Double ' Radiación en cal/cm2
	
	' Humedad específica es un dato que se recoge y no puede modificarse
	
	Public dato_humedad As Integer ' Dato de humedad en el clima
	
	' Radiación
	
	Public dato_radiacion As Integer ' Dato radiación en el clima 1 corresponde a Radiación Mensual; 2 a media de insolación; 3 a medida de radiación
	
	' Cálculo de la evapotranspiración por el método de Hargreaves --> EVT0_DIARIA_MENS_HARGREAVES
	
	Public b_Har As Double ' Coeficiente de ajuste b
	Public m_Har As Double ' Coeficiente de ajuste m
	
	' Parámetros de Thornthwaite
	
	Public IQ As Double ' Indice de calor
	Public a As Double ' Parámetro a obtenido a partir del indice de calor
	
	' Parámetros para cálculo de Penman - Monteith FAO 56
	
	Const pi As Double = 3.141592654
	Const Gsc As Double = 0.082 ' Constante solar --> MJ·m-2·min-1
	Const sigma As Double = 0.000000004903 ' Constante de Stefan-Boltzman --> MJ·K-4·m-2·día-1
	
	' Parámetros para cálculo de Penman - Monteith FAO 24
	
	Public adoor As Double
	Public bdoor As Double
	
	Public climo_max As Double ' Abscisa del punto de máximo temperaturas y lluvia
	
	' Variables para el cálculo del balance hídrico ########################################
	
	Structure fichaclima

		Dim numero As Short ' Número de clima
		
		Dim localidad As String ' Nombre de la localidad
		
		Dim latitud As Double ' Latitud de la localidad
		
		Dim longitud As Double ' Longitud de la localidad
		
		Dim altitud As Double ' Altitud de la localidad en msnm
		
		Dim provincia As String ' Pronvincia de la localidad
		
		' Coordenadas UTM del punto origen de la localidad.
		
		Dim xutm As Double
		Dim yutm As Double
		
		'<VB5ARRAYINI>
		' Variables climáticas promedio por meses.
		Dim T() As Double ' Temperatura media mensual
		Dim Tmax() As Double ' Temperatura máxima media mensual
		Dim Tmin() As Double ' Temperatura mínima media mensual
		Dim HRmax() As Double ' Humedad Relativa máxima media mensual
		Dim HRmin() As Double ' Humedad Relativa mínima media mensual
		Dim HRmed() As Double ' Humedad Relativa media mensual
		
		Dim insola() As Double ' Insolación media mensual
		Dim Rs() As Double ' Radiación
		
		Dim lluvia() As Double ' Lluvia media mensual
		Dim lluvia_anual As Double ' Lluvia total anual
		Dim frell() As Double ' Probabilidad de que haya una lluvia superior a 0.25 litros por metro cuadrado
		
		Dim viento() As Double ' Velocidad media mensual del viento sobre la estación meteorológica
		Dim zviento As Double ' Altura sobre el suelo a la que se mide la velocidad del viento sobre la estación
		
		Dim evt0() As Double ' Evapotranspiración potencial media mensual
		Dim evt0_anual As Double ' Evapotranspiración potencial media anual
		'</VB5ARRAYINI>
		
		Sub Initialize()
			' A bound of 12 gives 13 elements, and months use 1 to 12. Initialize must run before
			' any array is read, since the arrays start as Nothing.
			ReDim T(12)
			ReDim Tmax(12)
			ReDim Tmin(12)
			ReDim HRmax(12)
			ReDim HRmin(12)
			ReDim HRmed(12)
			ReDim insola(12)
			ReDim Rs(12)
			ReDim lluvia(12)
			ReDim frell(12)
			ReDim viento(12)
			ReDim evt0(12)
		End Sub
	End Structure
	
	''' <summary>
	''' Must be initialized and filled before any EVT0_* method is called.
	''' </summary>
	Public clima As fichaclima ' Clima de la estación

	''' <summary>
	''' Each array is declared with bound 12, giving indices 0 to 12; months use 1 to 12 and element
	''' 0 stays unused.
	''' </summary>
	Public hdia(12), deficit(12), Rs(12), Rso(12), Rns(12), Rnl(12), Rn(12), Ra(12), decli(12), dr(12), ws(12), G(12), ea(12), es(12), velv2(12), f(12), p(12), nN(12), evtc(12), evt0(12), evtd0(12) As Double
		
	Public Sub EVT0_DIARIA_MENS_THORNTHWAITE()
		
		Call INDEX_Q_ANUAL() ' Cálculo del índice de calor anual
		' IQ is a module value set by INDEX_Q_ANUAL, so that call must come first. IQ of zero,
		' with all months at 0 °C, divides by zero in the loop.
		a = PARAMETRO_A(IQ) ' Cálculo del parámetro estacional anual
		
		For mes = 1 To 12
			
			' Cálculo de la evapotranspiración mensual Thornthwaite
			evt0(mes) = duracionmes(mes) * 0.044444444444444446 * (10 * Math.Max(0, clima.T(mes)) / IQ) ^ a * HORAS_DE_LUZ(clima.latitud, mes)
			
		Next mes
		
	End Sub
	
	' Subprocedimiento que calcula el índice de calor anual
	Public Sub INDEX_Q_ANUAL()
		
		' Reset so repeated calls do not accumulate.
		IQ = 0
		For mes = 1 To 12
			' A monthly temperature of 15 adds about 5.28, so twelve such months give IQ ≈ 63.3. A
			' month below 0 °C counts as 0 °C, so it adds nothing here and has no ET0.
			IQ = IQ + (Math.Max(0, clima.T(mes)) / 5) ^ 1.514
		Next mes
		
	End Sub
	
	' Función que calcula el parámetro a (estacional anual) en función del índice de calor
	Public Function PARAMETRO_A(ByVal indice As Double) As Double
		
		' With IQ ≈ 63.3 this gives a ≈ 1.49.
		PARAMETRO_A = 0.49239 + 0.01792 * indice - 0.0000771 * (indice) ^ 2 + 0.000000675 * (indice) ^ 3
		
	End Function
	
	' Función que determina las horas de luz teóricas en un mes en función de la latitud
	Public Function HORAS_DE_LUZ(ByVal latitud As Double, ByVal mes As Integer) As Double
		
		Dim dec As Double
		Dim Hs As Double
		
		' Declination in radians, taken on the middle day of the month. June uses day 166, giving
		' about 0.407 rad.
		dec = 0.409 * Math.Sin(2 * pi * DIAJULIANO(MEDIOMES(mes), mes) / 365 - 1.39)
		
		' Latitude is in degrees and converted to radians. Beyond the polar circles the Acos
		' argument leaves [-1, 1] and Math.Acos returns NaN.
		Hs = Math.Acos(-Math.Tan(latitud * pi / 180) * Math.Tan(dec))
		
		' Converts the sunset hour angle to hours. At the equator Hs = π/2, which gives 12 h.
		HORAS_DE_LUZ = 24 * Hs / pi
		
	End Function
	
	' Subprocedimiento que calcula la evapotranspiración diaria media mensual potencial por el método de Penman (FAO56)
	Public Sub EVT0_DIARIA_MENS_PENMAN()
		
		' Cálculo de la radiación neta Rn
		
		' Cálculo de la radiación extraterrestre Ra
		Call RADIACION_EXTRA()
		
		' Cálculo de la radiación neta a nivel de suelo Rns y de la radiación neta saliente de onda larga Rnl
		Call RADIACION_SUELO()
		
		' Cálculo del déficit de vapor de agua D
		Call DEFICIT_VAPOR_AGUA()
		
		' Cálculo del flujo de calor del suelo G.
		Call CALOR_SUELO()
		
		' Cálculo de la velocidad del viento a 2 m del suelo.
		Call CALCVIENTO()
		
		' The calls above must stay in this order: RADIACION_SUELO reads ws and Ra set by
		' RADIACION_EXTRA, and DEFICIT_VAPOR_AGUA reads ea set by RADIACION_SUELO.
		For mes = 1 To 12
			
			evt0(mes) = duracionmes(mes) * (0.408 * delta(clima.T(mes)) * (Rn(mes) - G(mes)) + 900 / (clima.T(mes) + 273) * PSICRO(clima.altitud) * velv2(mes) * deficit(mes)) / (delta(clima.T(mes)) + PSICRO(clima.altitud) * (1 + 0.34 * velv2(mes)))
			
		Next mes
		
	End Sub
	
	' Cálculo de la radiación extraterrestre
	Public Sub RADIACION_EXTRA()
		
		' Multiplying by 24·60 turns Gsc, given per minute, into a daily Ra. Ra and ws are kept in
		' module arrays for RADIACION_SUELO and EVT0_DIARIA_MENS_HARGREAVES.
		For mes = 1 To 12
			
			decli(mes) = 0.409 * Math.Sin(2 * pi * DIAJULIANO(MEDIOMES(mes), mes) / 365 - 1.39)
			' Over the year dr ranges between 0.967 and 1.033.
			dr(mes) = 1 + 0.033 * Math.Cos(2 * pi * DIAJULIANO(MEDIOMES(mes), mes) / 365)
			ws(mes) = Math.Acos(-Math.Tan(clima.latitud * pi / 180) * Math.Tan(decli(mes)))
			Ra(mes) = 24 * 60 * Gsc * dr(mes) * (ws(mes) * Math.Sin(clima.latitud * pi / 180) * Math.Sin(decli(mes)) + Math.Cos(clima.latitud * pi / 180) * Math.Cos(decli(mes)) * Math.Sin(ws(mes))) / pi
			
		Next mes
		
	End Sub
	
	' Cálculo de la radiación neta a nivel de suelo Rns y de la radiación neta saliente de onda larga Rnl
	Public Sub RADIACION_SUELO()
		
		' Only dato_radiacion 1 (insolation) and 2 (measured Rs) assign Rs; any other value keeps
		' whatever Rs held from an earlier call.
		For mes = 1 To 12
			
			' Radiación a nivel de suelo R
			
			If dato_radiacion = 1 Then
				
				' Maximum daylight hours, for example 12 when ws = π/2.
				hdia(mes) = 24 * ws(mes) / pi
				' With 6 h of insolation and hdia = 12, Rs = 0.5·Ra.
				Rs(mes) = (0.25 + 0.5 * clima.insola(mes) / hdia(mes)) * Ra(mes)
				
			End If
			If dato_radiacion = 2 Then
				' Used unchanged, so it must be in the same units as Ra.
				Rs(mes) = clima.Rs(mes)
			End If
			
			'UPGRADE_WARNING: No se admite acceder a los miembros de datos compartidos o estáticos desde una instancia. Cambie la forma de acceso al miembro estático para evitar una excepción. "clima" está definido estáticamente.
			Rso(mes) = (0.75 + 0.00002 * clima.altitud) * Ra(mes)
			
			' Presión real de vapor de agua ea
			
			Select Case dato_humedad
				' Humidity is taken in percent. A dato_humedad other than 1, 2 or 3 leaves ea from
				' an earlier call.
				Case 1
					'UPGRADE_WARNING: No se admite acceder a los miembros de datos compartidos o estáticos desde una instancia. Cambie la forma de acceso al miembro estático para evitar una excepción. "clima" está definido estáticamente.
					ea(mes) = 0.5 * (VAPOR(clima.Tmin(mes)) * (clima.HRmax(mes) / 100) + VAPOR(clima.Tmax(mes)) * (clima.HRmin(mes) / 100))
				Case 2
					'UPGRADE_WARNING: No se admite acceder a los miembros de datos compartidos o estáticos desde una instancia. Cambie la forma de acceso al miembro estático para evitar una excepción. "clima" está definido estáticamente.
					ea(mes) = VAPOR(clima.Tmin(mes)) * clima.HRmax(mes) / 100
				Case 3
					'UPGRADE_WARNING: No se admite acceder a los miembros de datos compartidos o estáticos desde una instancia. Cambie la forma de acceso al miembro estático para evitar una excepción. "clima" está definido estáticamente.
					ea(mes) = 0.5 * (VAPOR(clima.Tmax(mes)) + VAPOR(clima.Tmin(mes))) * clima.HRmed(mes) / 100
			End Select
			
			' Radiación saliente de onda larga Rnl
			Rnl(mes) = sigma * (0.5 * ((clima.Tmax(mes) + 273.15) ^ 4 + (clima.Tmin(mes) + 273.15) ^ 4)) * (0.34 - 0.14 * (ea(mes)) ^ 0.5) * (1.35 * Rs(mes) / Rso(mes) - 0.35)
			
			' Radiación neta a nivel de suelo Rns
			
			'UPGRADE_WARNING: No se admite acceder a los miembros de datos compartidos o estáticos desde una instancia. Cambie la forma de acceso al miembro estático para evitar una excepción. "clima" está definido estáticamente.
			Rns(mes) = (1 - 0.23) * Rs(mes)
			
			' Radiación neta Rn
			Rn(mes) = Rns(mes) - Rnl(mes)
			
		Next mes
		
	End Sub
	
	' Función que calcula la pendiente de la curva de presión de vapor de agua en kPa·ºC-1
	Public Function delta(ByVal Tmes As Double) As Double
		
		' At 20 °C, VAPOR gives 2.338 kPa and the slope is about 0.145 kPa·ºC-1.
		delta = 4098 * VAPOR(Tmes) / (Tmes + 237.3) ^ 2
		
	End Function
	
	' Cálculo del déficit de vapor de agua D
	Public Sub DEFICIT_VAPOR_AGUA()
		For mes = 1 To 12
			' Saturation pressure is averaged from Tmax and Tmin, not taken at the mean
			' temperature. It reads ea, so RADIACION_SUELO must run first.
			es(mes) = 0.5 * (VAPOR(clima.Tmax(mes)) + VAPOR(clima.Tmin(mes)))
			deficit(mes) = es(mes) - ea(mes)
		Next mes
		
	End Sub
	
	' Cálculo del flujo de calor del suelo Gmes
	Public Sub CALOR_SUELO()
		' The year wraps around: January uses December and February, and December uses November
		' and January. For example, T(2)=10 and T(12)=6 give G(1)=0.28.
		G(1) = 0.07 * (clima.T(2) - clima.T(12))
		For mes = 2 To 11
			G(mes) = 0.07 * (clima.T(mes + 1) - clima.T(mes - 1))
		Next mes
		G(12) = 0.07 * (clima.T(1) - clima.T(11))
	End Sub
	
	' Cálculo de la velocidad del viento a 2 m del suelo.
	Public Sub CALCVIENTO()
		
		' El valor de la altura de medida
		'UPGRADE_WARNING: No se admite acceder a los miembros de datos compartidos o estáticos desde una instancia. Cambie la forma de acceso al miembro estático para evitar una excepción. "clima" está definido estáticamente.
		clima.zviento = 2
		For mes = 1 To 12
			' zviento is forced to 2 just above, overwriting any stored height. Ln(67.8·2 − 5.42)
			' ≈ 4.869, so velv2 comes out almost equal to clima.viento.
			velv2(mes) = 4.87 * clima.viento(mes) / Math.Log(67.8 * clima.zviento - 5.42)
		Next mes
		
	End Sub
	
	' Función que determina la constante psicrométrica en kPa C-1 en función de la altitud.
	Public Function PSICRO(ByVal altitud As Double) As Double
		
		' This gives 0.0674 at sea level and about 0.0599 at 1000 m.
		PSICRO = 0.0673645 * (((293 - 0.0065 * altitud) / 293) ^ 5.26)
		
	End Function
	
	' Función que determina la presión de vapor de agua en kPa en función de la temperatura
	Public Function VAPOR(ByVal temp As Double) As Double
		
		' 0.6108 kPa at 0 °C and 2.338 kPa at 20 °C.
		VAPOR = 0.6108 * Math.Exp(17.27 * temp / (temp + 237.3))
		
	End Function
	
	' Función que asigna a un mes un día para el cálculo estacional de la media de la radiación
	Public Function MEDIOMES(ByVal mes As Integer) As Integer
		' February's middle day is taken as 14, giving day of year 45.
		If mes = 2 Then
			MEDIOMES = 14
		Else
			MEDIOMES = 15
		End If
	End Function
	
	' Cálculo del día juliano
	Public Function DIAJULIANO(ByVal dia As Integer, ByVal mes As Integer) As Integer
		
		' Declaración de las variables en el procedimiento
		
		Dim i As Integer
		Dim dias_mes As Object
		
		' Definición del array dias_mes
		
		dias_mes = New Object() {"31", "28", "31", "30", "31", "30", "31", "31", "30", "31", "30", "31"}
		
		' Acumulación de los dias de los meses anteriores al que se va a pasar
		
		DIAJULIANO = 0
		' February is always 28 days. For mes = 1 the loop does not run and the result is just
		' dia. Example: (15, 6) gives 166. A mes above 13 indexes past dias_mes and throws.
		For i = 0 To mes - 2
			'UPGRADE_WARNING: Se detectó un acceso con restricciones, lo que puede producir resultados diferentes Ver: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="8BDDF005-70C2-47BC-B1BA-35826DC97C79"'
			DIAJULIANO = DIAJULIANO + CInt(dias_mes(i))
		Next i
		
		' Obtención del día Juliano
		
		DIAJULIANO = DIAJULIANO + dia
		
	End Function
	
	' Calendario, función que transforma el día juliano en la cadena día/mes. Sin visualización.
	Public Function DIACALENDARIO(ByVal dia_juliano As Integer) As String
		
		Dim fecha_dia, fecha_mes As String
		Dim dia_juliano1, fecha_dia1, n_anyos As Integer
		Dim dias_mes, meses As Object
		
		' Definición del array dias_mes
		dias_mes = New Object() {"31", "28", "31", "30", "31", "30", "31", "31", "30", "31", "30", "31"}
		meses = New Object() {"01", "02", "03", "04", "05", "06", "07", "08", "09", "10", "11", "12"}
		
		If dia_juliano > 0 Then
			
			' Reducción del dia_juliano al primer año
			
			If dia_juliano > 365 Then
				n_anyos = 1
				dia_juliano1 = dia_juliano
				' This reduces any day beyond 365 into 1..365. For example, 400 becomes 35 and 800
				' becomes 70. Leap days are never counted.
				Do While dia_juliano1 >= 366 ' Número de años
					dia_juliano1 = dia_juliano - 365 * (n_anyos)
					n_anyos = n_anyos + 1
				Loop 
				dia_juliano = dia_juliano1
			End If
			
			i = 0
			fecha_dia1 = 0
			
			' Month lengths are summed until the total reaches dia_juliano, leaving i one past the
			' month's index. For day 35: 31 is below 35, then 59 stops the loop with i=2, so the
			' day is 35−(59−28)=4 and the month is "02".
			Do 
				'UPGRADE_WARNING: Se detectó un acceso con restricciones, lo que puede producir resultados diferentes Ver: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="8BDDF005-70C2-47BC-B1BA-35826DC97C79"'
				fecha_dia1 = fecha_dia1 + CInt(dias_mes(i)) ' Acumulación de días
				i = i + 1
			Loop While fecha_dia1 < dia_juliano ' Parada en el instante que se llega al mes del dia_juliano
			
			' Asingación del día obtenido a la variable proyecto
			
			If fecha_dia1 > dia_juliano Then ' Caso en que el mes no termina el 31 de diciembre
				'UPGRADE_WARNING: Se detectó un acceso con restricciones, lo que puede producir resultados diferentes Ver: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="8BDDF005-70C2-47BC-B1BA-35826DC97C79"'
				fecha_dia = dia_juliano - (fecha_dia1 - dias_mes(i - 1))
			Else
				'UPGRADE_WARNING: Se detectó un acceso con restricciones, lo que puede producir resultados diferentes Ver: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="8BDDF005-70C2-47BC-B1BA-35826DC97C79"'
				fecha_dia = dias_mes(i - 1)
			End If
			
			If fecha_dia = 0 Then
				fecha_dia = 1
			End If
			
			' Padding keeps the result as four characters, ddmm, which NOMDIA reads with Mid at
			' positions 1 and 3.
			If Len(fecha_dia) = 1 Then ' Para que si son de un carácter le sume un 0.
				fecha_dia = "0" & fecha_dia
			End If
			
			'UPGRADE_WARNING: Se detectó un acceso con restricciones, lo que puede producir resultados diferentes Ver: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="8BDDF005-70C2-47BC-B1BA-35826DC97C79"'
			fecha_mes = meses(i - 1)
			
			DIACALENDARIO = fecha_dia & fecha_mes
		Else
			' Non-positive input returns a ready-made Spanish label rather than the ddmm code.
			DIACALENDARIO = "1 de enero"
		End If
	End Function
	
	''' <summary>
	''' ddmm holds two digits of day followed by two of month. idioma 0 means Spanish and 1 means
	''' English; any other value is out of range for niss.
	''' </summary>
	Public Function NOMDIA(ByVal ddmm As String, ByVal idioma As Integer) As String
		
		' Variables de la función
		' -----------------------
		
		Dim ddd As String ' Día
		Dim mmd As String ' Mes
		
		' Definición de los arrays meses de toda la función
		' ------------------------------------------------------
		
		Dim niss(1) As Object
		Dim MESESESPA(11), meseEngli(11) As Object
		
		MESESESPA(0) = "enero"
		MESESESPA(1) = "febrero"
		MESESESPA(2) = "marzo"
		MESESESPA(3) = "abril"
		MESESESPA(4) = "mayo"
		MESESESPA(5) = "junio"
		MESESESPA(6) = "julio"
		MESESESPA(7) = "agosto"
		MESESESPA(8) = "septiembre"
		MESESESPA(9) = "octubre"
		MESESESPA(10) = "noviembre"
		MESESESPA(11) = "diciembre"
		
		meseEngli(0) = "January"
		meseEngli(1) = "February"
		meseEngli(2) = "March"
		meseEngli(3) = "April"
		meseEngli(4) = "May"
		meseEngli(5) = "June"
		meseEngli(6) = "July"
		meseEngli(7) = "August"
		meseEngli(8) = "September"
		meseEngli(9) = "October"
		meseEngli(10) = "November"
		meseEngli(11) = "December"
		
		' Indexed by idioma, so index 0 must stay Spanish and index 1 English.
		niss(0) = MESESESPA
		niss(1) = meseEngli
		
		' Transformación de la fecha
		' --------------------------
		ddd = CStr(CInt(Mid(ddmm, 1, 2)))
		
		' Para el inglés, el día -1. ts= two characters
		' ----------------------
		If idioma = 1 Then
			' Days 11, 12 and 13 fall to "th".
			Select Case CInt(Mid(ddmm, 1, 2))
				Case 1
					ddd = ddd & "st"
				Case 2
					ddd = ddd & "nd"
				Case 3
					ddd = ddd & "rd"
				Case 21
					ddd = ddd & "st"
				Case 22
					ddd = ddd & "nd"
				Case 23
					ddd = ddd & "rd"
				Case 31
					ddd = ddd & "st"
				Case Else
					ddd = ddd & "th"
			End Select
		End If
		
		' Para construir el string final
		'UPGRADE_WARNING: Se detectó un acceso con restricciones, lo que puede producir resultados diferentes Ver: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="8BDDF005-70C2-47BC-B1BA-35826DC97C79"'
		mmd = CStr(niss(idioma)((CInt(Mid(ddmm, 3, 2)) - 1)))
		
		' Los dos primeros lugares son únicos en ingles y castellano
		' ----------------------------------------------------------
		Select Case idioma
			' "0402" gives "4 de febrero" or "February 4th".
			Case 0
				NOMDIA = ddd & " de " & mmd
			Case 1
				NOMDIA = mmd & " " & ddd
		End Select
		
	End Function
	
	' Subprocedimiento que calcula la evapotranspiración diaria media mensual potencial por el método de Hargreaves (FAO56)
	Public Sub EVT0_DIARIA_MENS_HARGREAVES()
		
		' b_Har = 0 and m_Har = 1 leave the estimate unadjusted. They are reset on every call
		' because they are module-level. If Tmax is below Tmin, the square root yields NaN.
		b_Har = 0
		m_Har = 1
		
		' Cálculo de la radiación extraterrestre Ra
		Call RADIACION_EXTRA()
		
		' Cálculo de la evapotranspiración mensual Hargreaves
		For mes = 1 To 12
			
			' Cálculo de transformar los hs/d en MJ/m2 d hay que dividir por 2.45
			evt0(mes) = duracionmes(mes) * (b_Har + m_Har * (0.0009384 * ((clima.T(mes) + 17.8) * ((clima.Tmax(mes) - clima.Tmin(mes)) ^ 0.5)) * Ra(mes)))
			
		Next mes
		
	End Sub
	
	' Subprocedimiento que calcula la evapotranspiración diaria media mensual potencial por el método de Blaney-Criddle (FAO24)
	Public Sub EVT0_DIARIA_MENS_BLANEY()
		
		' Twelve daylight hours give p ≈ 0.274. At 20 °C that makes f ≈ 4.75.
		For mes = 1 To 12
			
			' Determinación de las horas diarias de luz teóricas.
			p(mes) = HORAS_DE_LUZ(clima.latitud, mes) * 100 / 4380
			
			' Fórmula original escalar de Blaney-Criddle
			f(mes) = p(mes) * (0.46 * clima.T(mes) + 8.13)
			
			' Proporción de horas de sol brillante
			nN(mes) = clima.insola(mes) / HORAS_DE_LUZ(clima.latitud, mes)
			
			' Obtención del coeficiente ponderal
			
			Select Case clima.HRmin(mes)
				' Each of the three levels splits below, above and between its limits. Values
				' exactly at 20, 50, 0.6, 0.8, 2 or 5 fall into the middle row. The adoor and
				' bdoor values chosen here apply to this month only.
				Case Is < 20
					Select Case nN(mes)
						Case Is < 0.6
							Select Case clima.viento(mes)
								Case Is < 2
									adoor = -2
									bdoor = 1.15
								Case Is > 5
									adoor = -1.6
									bdoor = 1.4
								Case Else
									adoor = -1.8
									bdoor = 1.28
							End Select
						Case Is > 0.8
							Select Case clima.viento(mes)
								Case Is < 2
									adoor = -2.3
									bdoor = 1.35
								Case Is > 5
									adoor = -1.8
									bdoor = 1.73
								Case Else
									adoor = -2.05
									bdoor = 1.55
							End Select
						Case Else
							Select Case clima.viento(mes)
								Case Is < 2
									adoor = -2.6
									bdoor = 1.55
								Case Is > 5
									adoor = -2
									bdoor = 2.06
								Case Else
									adoor = -2.3
									bdoor = 1.82
							End Select
					End Select
				Case Is > 50
					Select Case nN(mes)
						Case Is < 0.6
							Select Case clima.viento(mes)
								Case Is < 2
									adoor = -1.65
									bdoor = 0.98
								Case Is > 5
									adoor = -1.45
									bdoor = 0.8
								Case Else
									adoor = -1.55
									bdoor = 0.88
							End Select
						Case Is > 0.8
							Select Case clima.viento(mes)
								Case Is < 2
									adoor = -2.15
									bdoor = 1.14
								Case Is > 5
									adoor = -1.7
									bdoor = 1.31
								Case Else
									adoor = -1.95
									bdoor = 1.22
							End Select
						Case Else
							Select Case clima.viento(mes)
								Case Is < 2
									adoor = -1.8
									bdoor = 0.97
								Case Is > 5
									adoor = -1.7
									bdoor = 1.16
								Case Else
									adoor = -1.75
									bdoor = 1.06
							End Select
					End Select
				Case Else
					Select Case nN(mes)
						Case Is < 0.6
							Select Case clima.viento(mes)
								Case Is < 2
									adoor = -2
									bdoor = 1.05
								Case Is > 5
									adoor = -1.7
									bdoor = 1.25
								Case Else
									adoor = -1.85
									bdoor = 1.15
							End Select
						Case Is > 0.8
							Select Case clima.viento(mes)
								Case Is < 2
									adoor = -2.4
									bdoor = 1.37
								Case Is > 5
									adoor = -2.55
									bdoor = 1.82
								Case Else
									adoor = -2.5
									bdoor = 1.61
							End Select
						Case Else
							Select Case clima.viento(mes)
								Case Is < 2
									adoor = -2.2
									bdoor = 1.2
								Case Is > 5
									adoor = -2.1
									bdoor = 1.52
								Case Else
									adoor = -2.15
									bdoor = 1.38
							End Select
					End Select
			End Select
			
			' Cálculo del coeficiente ponderado para meses altos y para cálculo estacional
			evt0(mes) = duracionmes(mes) * (adoor + bdoor * f(mes))
			
		Next mes
		
	End Sub
End Module
