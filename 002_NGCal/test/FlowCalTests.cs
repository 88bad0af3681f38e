using NG_Cal;
using Xunit;
using Cal = NG_Cal.NG_Cal;

public class FlowCalTests
{
    [Fact]
    public void FlowConvert_GoesFromBaseToWorkAndBack()
    {
        var g = new Cal.GasPropsSTRUCT { dCbtj = 1, dZf = 1, dZb = 1 };
        var f = new Cal.FlowParStruct { dVFlowb = 100, dPf = 1, dTf = 288.15 };
        Assert.Equal(10.1325, FlowCal.FlowConvert_BaseToWork(ref f, ref g), 10);
        f.dVFlowb = 0;
        Assert.Equal(100, FlowCal.FlowConvert_WorkToBase(ref f, ref g), 10);
        Assert.Equal(100, f.dVFlowb, 10);
        g.dZf = 0;                                  // the zero-Z guard
        Assert.Equal(0, FlowCal.FlowConvert_BaseToWork(ref f, ref g));
    }

    [Fact]
    public void DataEr_DataAVG_GetMax_GiveTheStatisticsOfReadings()
    {
        double dAver = 0;
        Assert.Equal(10, FlowCal.DataEr(ref dAver, new double[] { 9, 10, 11 }), 10);
        Assert.Equal(10, dAver, 10);
        Assert.Equal(10, FlowCal.DataAVG(new double[] { 9, 10, 11 }), 10);
        double dMin = 0;
        var data = new double[] { 3, 9, 1, 5 };
        Assert.Equal(9, FlowCal.GetMax(data, ref dMin));
        Assert.Equal(1, dMin);
        Assert.Equal(new double[] { 9, 5, 3, 1 }, data);
    }

    [Fact]
    public void CaiLiaoPzxs_GivesTheMaterialCoefficientOrZero()
    {
        Assert.Equal(11.75, FlowCal.CaiLiaoPzxs(0));
        Assert.Equal(17.2, FlowCal.CaiLiaoPzxs(14));
        Assert.Equal(0, FlowCal.CaiLiaoPzxs(15));
    }
}
