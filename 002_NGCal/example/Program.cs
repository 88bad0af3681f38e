// One natural gas at 4 MPa and 20 °C through NG_Cal and FlowCal.
using System;
using NG_Cal;
using Cal = NG_Cal.NG_Cal;

var x = new double[Cal.NUMBEROFCOMPONENTS];
x[0] = 0.9247; x[1] = 0.0175; x[2] = 0.0068; x[3] = 0.0350; x[4] = 0.0098; x[10] = 0.0034; x[11] = 0.0022; x[13] = 0.0006;
var gas = new Cal.GasPropsSTRUCT { adMixture = x, dCbtj = 2, dPf = 4.0E6, dTf = 293.15 };
var cal = new Cal();
cal.NG_Cal_Init();

Console.WriteLine($"speed of sound     {cal.SOS(ref gas):F3} m/s");
Console.WriteLine($"Z working / base   {gas.dZf:F6} / {gas.dZb:F6}");
Console.WriteLine($"density working    {gas.dRhof:F4} kg/m3");
Console.WriteLine($"isentropic exp.    {gas.dKappa:F4}");
Console.WriteLine($"C*                 {cal.Crit(ref gas, 0):F6}");
var flow = new Cal.FlowParStruct { dPf = gas.dPf / 1.0E6, dTf = gas.dTf, dVFlowf = 100 };
cal.NGFLowCal(ref gas, ref flow);
Console.WriteLine($"GB/T 11062 Z       {cal.GB11062Cal(ref gas):F7}");
Console.WriteLine($"gross / net CV     {gas.dHhvv:F4} / {gas.dLhvv:F4} MJ/m3");
Console.WriteLine($"density base       {gas.dRhob11062:F6} kg/m3, relative {gas.dRD_Real11062:F6}");
Console.WriteLine($"Wobbe index        {gas.dWobbeIndex:F4} MJ/m3");
Console.WriteLine($"100 m3/h working = {FlowCal.FlowConvert_WorkToBase(ref flow, ref gas):F3} m3/h at 20 °C, 101.325 kPa");
cal.NG_Cal_UnInit();
