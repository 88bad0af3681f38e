using System;

namespace NG_Cal
{
    /// <summary>
    /// GB/T 11062-1998 (ISO 6976:1995): calorific values, density, relative density and Wobbe
    /// index at the reference state that dCbtj selects, combustion and metering at one temperature.
    /// </summary>
    public class GB11062
    {
        #region GB/T 11062-1998 物性数据
        // M g/mol; Hs and Hi kJ/mol at 0, 15, 20 °C; √b at 0, 15, 20 °C
        private static readonly double[,] adComp =
        {
            { 16.043, 892.97, 891.56, 891.09, 802.82, 802.69, 802.65, 0.0490, 0.0447, 0.0436 },
            { 28.0135, 0, 0, 0, 0, 0, 0, 0.0224, 0.0173, 0.0173 },
            { 44.010, 0, 0, 0, 0, 0, 0, 0.0819, 0.0748, 0.0728 },
            { 30.070, 1564.34, 1562.14, 1561.41, 1429.12, 1428.84, 1428.74, 0.1000, 0.0922, 0.0894 },
            { 44.097, 2224.01, 2221.10, 2220.13, 2043.71, 2043.37, 2043.23, 0.1453, 0.1338, 0.1288 },
            { 18.0153, 45.074, 44.433, 44.224, 0, 0, 0, 0.2646, 0.2345, 0.2191 },
            { 34.082, 562.94, 562.38, 562.19, 517.87, 517.95, 517.97, 0.1000, 0.1000, 0.1000 },
            { 2.0159, 286.63, 286.15, 285.99, 241.56, 241.72, 241.76, -0.0040, -0.0048, -0.0051 },
            { 28.010, 282.80, 282.91, 282.95, 282.80, 282.91, 282.95, 0.0265, 0.0224, 0.0200 },
            { 31.9988, 0, 0, 0, 0, 0, 0, 0.0316, 0.0283, 0.0265 },
            { 58.123, 2874.20, 2870.58, 2869.38, 2648.83, 2648.42, 2648.26, 0.2049, 0.1789, 0.1703 },
            { 58.123, 2883.82, 2879.76, 2878.57, 2658.45, 2657.60, 2657.45, 0.2069, 0.1871, 0.1783 },
            { 72.150, 3535.98, 3531.68, 3530.24, 3265.54, 3265.08, 3264.89, 0.2510, 0.2280, 0.2168 },
            { 72.150, 3542.89, 3538.60, 3537.17, 3272.45, 3272.00, 3271.83, 0.2864, 0.2510, 0.2345 },
            { 86.177, 4203.23, 4198.24, 4196.58, 3887.71, 3887.21, 3887.01, 0.3286, 0.2950, 0.2846 },
            { 100.204, 4862.87, 4857.18, 4855.29, 4502.28, 4501.72, 4501.49, 0.4123, 0.3661, 0.3521 },
            { 114.231, 5522.40, 5516.01, 5513.88, 5116.73, 5116.11, 5115.87, 0.5079, 0.4450, 0.4278 },
            { 128.258, 6182.91, 6175.82, 6173.46, 5732.17, 5731.49, 5731.22, 0.6221, 0.5385, 0.5148 },
            { 142.285, 6842.69, 6834.90, 6832.31, 6346.88, 6346.14, 6345.85, 0.7523, 0.6450, 0.6140 },
            { 4.0026, 0, 0, 0, 0, 0, 0, 0.0006, 0.0002, 0.0000 },
            { 39.948, 0, 0, 0, 0, 0, 0, 0.0316, 0.0283, 0.0265 }
        };
        private static readonly double[] adZair = { 0.99941, 0.99958, 0.99963 };  // 空气压缩因子
        private const double dMair = 28.9626;   // 干空气摩尔质量 g/mol
        #endregion

        /// <summary>
        /// dCbtj 0, 1, 2: 0, 15, 20 °C at 101.325 kPa; 3: the 15 °C tables at 101.55981 kPa and
        /// 288.7055555 K; any other value is taken as 0. Fills dZb11062, dRhob11062 (kg/m³),
        /// dRD_Ideal11062, dRD_Real11062, dHhvMol, dLhvMol (kJ/mol), dHhvm, dLhvm (MJ/kg), dHhvv,
        /// dLhvv and dWobbeIndex (real, MJ/m³).
        /// </summary>
        public void Run(ref NG_Cal.GasPropsSTRUCT ptAGA10)
        {
            int iCol;       // 表列 0 = 0 °C, 1 = 15 °C, 2 = 20 °C
            double dP2;     // 计量参比压力 kPa
            double dT2;     // 计量参比温度 K
            switch (ptAGA10.dCbtj)
            {
                case 1:
                    iCol = 1; dP2 = 101.325; dT2 = 288.15;
                    break;
                case 2:
                    iCol = 2; dP2 = 101.325; dT2 = 293.15;
                    break;
                case 3:
                    iCol = 1; dP2 = 101.55981; dT2 = 288.7055555;
                    break;
                default:
                    iCol = 0; dP2 = 101.325; dT2 = 273.15;
                    break;
            }
            double dM = 0, dSumB = 0, dHs = 0, dHi = 0;
            for (int i = 0; i < NG_Cal.NUMBEROFCOMPONENTS; i++)
            {
                double dX = ptAGA10.adMixture[i];
                dM += dX * adComp[i, 0];
                dHs += dX * adComp[i, 1 + iCol];
                dHi += dX * adComp[i, 4 + iCol];
                dSumB += dX * adComp[i, 7 + iCol];
            }
            // Z = 1 − (p2/101.325)·(Σx√b)², which is the 1998 form at 101.325 kPa.
            double dZ = 1 - dP2 / 101.325 * dSumB * dSumB;
            double dMolV = dP2 / (NG_Cal.RGAS * dT2);   // kmol/m³
            ptAGA10.dZb11062 = dZ;
            ptAGA10.dRhob11062 = dM * dMolV / dZ;
            ptAGA10.dRD_Ideal11062 = dM / dMair;
            ptAGA10.dRD_Real11062 = dM / dMair * adZair[iCol] / dZ;
            ptAGA10.dHhvMol = dHs;
            ptAGA10.dLhvMol = dHi;
            ptAGA10.dHhvm = dHs / dM;
            ptAGA10.dLhvm = dHi / dM;
            ptAGA10.dHhvv = dHs * dMolV / dZ;
            ptAGA10.dLhvv = dHi * dMolV / dZ;
            ptAGA10.dWobbeIndex = ptAGA10.dHhvv / Math.Sqrt(ptAGA10.dRD_Real11062);
        }
    }
}
