/*
 * xUnit tests that pass a gas-properties struct by ref to the NG_Cal calculator and check what it
 * writes back. SOS fills in the flowing-state properties and sets lStatus, Crit returns a flow
 * function, and NGFLowCal and GB11062Cal work from base-volume flow and composition. Several tests
 * reuse one calculator across calls, so they also check that one call leaves nothing behind that
 * spoils the next.
 */
using NG_Cal;
using Xunit;
using Cal = NG_Cal.NG_Cal;

public class NG_CalTests
{
    // The AGA8 DETAIL check mixture, in gascomp order.
    private static Cal.GasPropsSTRUCT CheckGas(double dPf, double dTf)
    {
        return new Cal.GasPropsSTRUCT
        {
            adMixture = new double[] { 0.77824, 0.02, 0.06, 0.08, 0.03, 0.0001, 0.0025, 0.004, 0.002, 0.005, 0.0015, 0.003, 0.0005, 0.00165, 0.00215, 0.00088, 0.00024, 0.00015, 0.00009, 0.007, 0.001 },
            dPf = dPf,
            dTf = dTf
        };
    }

    // The 8-component gas of the GB/T 11062 worked example.
    private static double[] EightComponentGas()
    {
        // Components not set below stay zero; the eight listed fractions sum to exactly 1.0000.
        var x = new double[Cal.NUMBEROFCOMPONENTS];
        x[0] = 0.9247; x[1] = 0.0175; x[2] = 0.0068; x[3] = 0.0350; x[4] = 0.0098; x[10] = 0.0034; x[11] = 0.0022; x[13] = 0.0006;
        return x;
    }

    private static void Near(double expected, double actual, double relative)
    {
        // Uses a relative band, so 712.6393684 with 1e-9 allows about ±7.1e-7. Abs keeps the band
        // ordered for negative expectations such as the entropy value.
        Assert.InRange(actual, expected - System.Math.Abs(expected) * relative, expected + System.Math.Abs(expected) * relative);
    }

    [Fact]
    public void SOS_GivesTheAga8CheckValues()
    {
        var g = CheckGas(5.0E7, 400);
        double dSOS = new Cal().SOS(ref g);
        Assert.Equal(Cal.NORMAL, g.lStatus);
        Near(712.6393684, dSOS, 1e-9);
        Near(1.1738013641, g.dZf, 1e-9);
        Near(263.1174, g.dRhof, 1e-6);
        Near(2.6725092, g.dKappa, 1e-7);
        // J/kg and J/(kg·K) back to the molar check values
        Near(1164.699096269, g.dH * g.dMrx / 1000, 1e-9);
        // The expected molar entropy is negative, and Near's Abs handles that sign.
        Near(-38.548826847, g.dS * g.dMrx / 1000, 1e-9);
        Near(58.546176724, g.dCp * g.dMrx / 1000, 1e-9);
        Near(39.120761544, g.dCv * g.dMrx / 1000, 1e-9);
    }

    [Fact]
    public void SOS_ReportsAStateWithNoGasDensity()
    {
        var cal = new Cal();
        // Reuses the same calculator for both failing states, so each status must be reset rather
        // than carried over.
        var g = CheckGas(1.0E12, 200);        // no density below the AGA8 limit reaches it
        cal.SOS(ref g);
        Assert.Equal(Cal.MAX_DENSITY_IN_BRAKET_EXCEEDED, g.lStatus);
        g = CheckGas(1.0E6, 160);             // two-phase: P falls with rising density
        cal.SOS(ref g);
        Assert.Equal(Cal.NEGATIVE_DENSITY_DERIVATIVE, g.lStatus);
    }

    [Fact]
    public void Crit_GivesTheRealGasCriticalFlowFunctionAndRestoresTheWorkingState()
    {
        var cal = new Cal();
        var n2 = new Cal.GasPropsSTRUCT { adMixture = new double[Cal.NUMBEROFCOMPONENTS], dPf = 101325, dTf = 300 };
        // A single component at mole fraction 1 and every other fraction zero.
        n2.adMixture[1] = 1;
        Near(0.684927, cal.Crit(ref n2, 0), 5e-4);
        var g = CheckGas(5.0E6, 300);
        Near(0.710251, cal.Crit(ref g, 0), 5e-4);
        Assert.Equal(Cal.NORMAL, g.lStatus);
        // Crit changes the working state internally, but the caller's pressure and temperature
        // must come back exactly as given.
        Assert.Equal(5.0E6, g.dPf);
        Assert.Equal(300, g.dTf);
    }

    [Theory]
    [InlineData(1, 0.9977100, 919.0858, 38.95947, 35.14488, 0.740875, 0.604594, 50.10502)]
    [InlineData(2, 0.9978268, 918.6086, 38.27061, 34.53962, 0.728153, 0.604553, 49.22074)]
    public void NGFLowCal_GivesTheGB11062Values(long dCbtj, double dZ, double dHs, double dHsv, double dHiv, double dRho, double dD, double dWs)
    {
        var cal = new Cal();
        var g = new Cal.GasPropsSTRUCT { adMixture = EightComponentGas(), dCbtj = dCbtj };
        var f = new Cal.FlowParStruct { dVFlowb = 12.5 };
        // Given only dVFlowb, NGFLowCal returns that same base flow of 12.5.
        Assert.Equal(12.5, cal.NGFLowCal(ref g, ref f));
        // dCbtj selects the reference condition, and cases 1 and 2 each expect their own set of
        // values.
        Near(dZ, cal.GB11062Cal(ref g), 1e-7);
        Near(dHs, g.dHhvMol, 1e-7);
        Near(dHsv, g.dHhvv, 1e-6);
        Near(dHiv, g.dLhvv, 1e-6);
        Near(dRho, g.dRhob11062, 1e-6);
        Near(dD, g.dRD_Real11062, 1e-6);
        Near(dWs, g.dWobbeIndex, 1e-6);
    }

    [Fact]
    public void UnInit_DropsTheCalculatorsAndCritMakesThemAgain()
    {
        var cal = new Cal();
        Assert.Equal(Cal.NG_Cal_INITIALIZED, cal.NG_Cal_Init());
        cal.NG_Cal_UnInit();
        // UnInit releases the helpers, so ptTherm reads null.
        Assert.Null(cal.ptTherm);
        var g = CheckGas(5.0E6, 300);
        // Crit must still work after UnInit by building its helpers again, as the non-null
        // ptDetail shows.
        Near(0.710251, cal.Crit(ref g, 0), 5e-4);
        Assert.NotNull(cal.ptDetail);
    }
}
