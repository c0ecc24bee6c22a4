''' <summary>
''' Checks the calcite and gypsum equilibrium routine MODQUIM on waters set directly in the shared
''' ion array. The constructor runs before each test: it points the program at an empty schema
''' database, reads the constants and the ion and equation parameters through CN, closes CN and
''' calls MACHEPS. Equilibrate then zeroes ions 3 to 9, sets the chosen totals, Alk, pCO2 and the
''' solid amounts, and runs MODQUIM. The tests then read the result back from CaCO3s, CaSO4s, the
''' ion totals and Alk.
''' </summary>
Public Class SoilSolutionChemistryTests

    Public Sub New()
        UseDatabase(NewDatabase(""))
        CN.Open()
        LECTURA_CONSTANTES()
        LECTURA_PARAMETROS_ION()
        LECTURA_PARAMETROS_ECUACION_CE()
        CN.Close()
        MACHEPS()
    End Sub

    ''' <summary>
    ''' Brings a sodium chloride water of the given calcium, sulfate and alkalinity (mol/l), with
    ''' calcite and gypsum present, to equilibrium at the given log pCO2.
    ''' </summary>
    Private Shared Sub Equilibrate(ByVal calcium As Double, ByVal sulfate As Double, ByVal alkalinity As Double, ByVal logPCO2 As Double, ByVal calcite As Double, ByVal gypsum As Double)
        For i As Integer = 3 To 9
            ion(i).Ctotal = 0
        Next
        ion(3).Ctotal = 0.01 : ion(7).Ctotal = 0.01
        ion(5).Ctotal = calcium : ion(9).Ctotal = sulfate
        Alk = alkalinity : pCO2 = 10 ^ logPCO2
        CaCO3s = calcite : CaSO4s = gypsum
        MODQUIM()
    End Sub

    <Fact>
    Public Sub GypsumPrecipitatesToSaturationAndDissolvesUpToWhatIsPresent()
        Equilibrate(0.04, 0.04, 0.0001, -3.5, 0, 0)
        Assert.InRange(CaSO4s, 0.001, 0.04)
        Assert.Equal(0.04 - CaSO4s, ion(5).Ctotal, 12)
        ' Saturation is checked as the product of the calcium and sulfate totals equalling
        ' K(6).Kaparente.
        Assert.Equal(K(6).Kaparente, ion(5).Ctotal * ion(9).Ctotal, 12)

        Equilibrate(0.002, 0.002, 0.0001, -3.5, 0, 0.1)
        Assert.Equal(0.1 - (ion(5).Ctotal - 0.002), CaSO4s, 12)
        Assert.Equal(K(6).Kaparente, ion(5).Ctotal * ion(9).Ctotal, 12)

        ' Too little gypsum to saturate the water: all of it dissolves.
        Equilibrate(0.002, 0.002, 0.0001, -3.5, 0, 0.001)
        Assert.Equal(0.0, CaSO4s)
        ' All 0.001 of gypsum dissolves, so calcium goes from 0.002 to 0.003.
        Assert.Equal(0.003, ion(5).Ctotal, 12)
    End Sub

    <Fact>
    Public Sub CalcitePrecipitatesAndDissolvesWithTwoEquivalentsOfAlkalinityPerMole()
        Equilibrate(0.01, 0.001, 0.01, -3.5, 0, 0)
        Assert.True(CaCO3s > 0.001)
        Assert.Equal(0.01 - CaCO3s, ion(5).Ctotal, 12)
        ' Each mole of calcite that precipitates takes two equivalents of alkalinity, hence 0.01 -
        ' 2 * CaCO3s.
        Assert.Equal(0.01 - 2 * CaCO3s, Alk, 12)

        Equilibrate(0.001, 0.001, 0.002, -2, 0.05, 0)
        Assert.True(CaCO3s < 0.05)
        Assert.Equal(0.001 + (0.05 - CaCO3s), ion(5).Ctotal, 12)
        Assert.Equal(0.002 + 2 * (0.05 - CaCO3s), Alk, 12)
    End Sub

End Class
