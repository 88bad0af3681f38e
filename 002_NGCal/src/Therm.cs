using System;

namespace NG_Cal
{
    /// <summary>
    /// Thermodynamic properties from AGA8 DETAIL (Detail, the residual part) and the GERG-2008
    /// ideal-gas part, in the units of GasPropsSTRUCT (Pa, K, kg/m³, J/kg, J/(kg·K), m/s).
    /// </summary>
    public class Therm
    {
        #region 理想气体常数
        // n1, n2, n3, n4, n5, n6, n7, th4, th5, th6, th7
        private static readonly double[,] adIdeal =
        {
            { 29.83843397, -15999.69151, 4.00088, 0.76315, 0.0046, 8.74432, -4.46921, 820.659, 178.41, 1062.82, 1090.53 },
            { 17.56770785, -2801.729072, 3.50031, 0.13732, -0.1466, 0.90066, 0, 662.738, 680.562, 1740.06, 0 },
            { 20.65844696, -4902.171516, 3.50002, 2.04452, -1.06044, 2.03366, 0.01393, 919.306, 865.07, 483.553, 341.109 },
            { 36.73005938, -23639.65301, 4.00263, 4.33939, 1.23722, 13.1974, -6.01989, 559.314, 223.284, 1031.38, 1071.29 },
            { 44.70909619, -31236.63551, 4.02939, 6.60569, 3.197, 19.1921, -8.37267, 479.856, 200.893, 955.312, 1027.29 },
            { 21.57882705, -7766.733078, 4.00392, 0.01059, 0.98763, 3.06904, 0, 268.795, 1141.41, 2507.37, 0 },
            { 21.5830944, -6069.035869, 4, 3.11942, 1.00243, 0, 0, 1833.63, 847.181, 0, 0 },
            { 13.07520288, -5836.943696, 2.47906, 0.95806, 0.45444, 1.56039, -1.3756, 228.734, 326.843, 1651.71, 1671.69 },
            { 17.45786899, -2635.244116, 3.50055, 1.02865, 0.00493, 0, 0, 1550.45, 704.525, 0, 0 },
            { 16.8017173, -2318.32269, 3.50146, 1.07558, 1.01334, 0, 0, 2235.71, 1116.69, 0, 0 },
            { 34.30180349, -38525.50276, 4.06714, 8.97575, 5.25156, 25.1423, 16.1388, 438.27, 198.018, 1905.02, 893.765 },
            { 36.53237783, -38957.80933, 4.33944, 9.44893, 6.89406, 24.4618, 14.7824, 468.27, 183.636, 1914.1, 903.185 },
            { 43.17218626, -51198.30946, 4, 11.7618, 20.1101, 33.1688, 0, 292.503, 910.237, 1919.37, 0 },
            { 42.67837089, -45215.83, 4, 8.95043, 21.836, 33.4032, 0, 178.67, 840.538, 1774.25, 0 },
            { 46.99717188, -52746.83318, 4, 11.6977, 26.8142, 38.6164, 0, 182.326, 859.207, 1826.59, 0 },
            { 52.07631631, -57104.81056, 4, 13.7266, 30.4707, 43.5561, 0, 169.789, 836.195, 1760.46, 0 },
            { 57.25830934, -60546.76385, 4, 15.6865, 33.8029, 48.1731, 0, 158.922, 815.064, 1693.07, 0 },
            { 62.09646901, -66600.12837, 4, 18.0241, 38.1235, 53.3415, 0, 156.854, 814.882, 1693.79, 0 },
            { 65.93909154, -74131.45483, 4, 21.0069, 43.4931, 58.3657, 0, 164.947, 836.264, 1750.24, 0 },
            { 10.04639507, -745.375, 2.5, 0, 0, 0, 0, 0, 0, 0, 0 },
            { 10.04639507, -745.375, 2.5, 0, 0, 0, 0, 0, 0, 0, 0 }
        };
        private static readonly double dD0 = 101.325 / (NG_Cal.RGAS * 298.15);  // 理想气体参考密度 mol/L
        #endregion

        /// <summary>
        /// Runs Detail on ptAGA10 (dMrx, base and working Z and densities), then fills dH, dS, dCp,
        /// dCv, dk, dKappa and dSOS at the working state dPf, dTf.
        /// </summary>
        public void Run(ref NG_Cal.GasPropsSTRUCT ptAGA10, ref Detail ptDetail)
        {
            ptDetail.Run(ref ptAGA10);
            double dT = ptAGA10.dTf;
            double dD = ptAGA10.dDf;
            double dUo = 0, dSo = 0, dCvo = 0;
            for (int i = 0; i < NG_Cal.NUMBEROFCOMPONENTS; i++)
            {
                double dX = ptAGA10.adMixture[i];
                if (dX <= 0) continue;
                double dN3 = adIdeal[i, 2] - 1;
                double dUi = adIdeal[i, 1] + dN3 * dT;
                double dSi = Math.Log(dX * dD / dD0) + adIdeal[i, 0] - dN3 * (1 + Math.Log(dT));
                double dCvi = dN3;
                for (int j = 3; j < 7; j++)
                {
                    double dTh = adIdeal[i, j + 4], dN = adIdeal[i, j];
                    if (dTh == 0) continue;
                    double dZz = dTh / dT;
                    if (j % 2 == 1)  // n4, n6: sinh
                    {
                        dUi += dN * dTh / Math.Tanh(dZz);
                        dSi += dN * (Math.Log(Math.Abs(Math.Sinh(dZz))) - dZz / Math.Tanh(dZz));
                        dCvi += dN * Math.Pow(dZz / Math.Sinh(dZz), 2);
                    }
                    else             // n5, n7: cosh
                    {
                        dUi -= dN * dTh * Math.Tanh(dZz);
                        dSi -= dN * (Math.Log(Math.Cosh(dZz)) - dZz * Math.Tanh(dZz));
                        dCvi += dN * Math.Pow(dZz / Math.Cosh(dZz), 2);
                    }
                }
                dUo += dX * dUi;
                dSo += dX * dSi;
                dCvo += dX * dCvi;
            }
            // 总性质 J/mol, J/(mol·K); H = U + P/D with P/D = R·T·Z
            double dH = NG_Cal.RGAS * dUo + ptDetail.dUr + NG_Cal.RGAS * dT * ptDetail.dZ;
            double dS = -NG_Cal.RGAS * dSo + ptDetail.dSr;
            double dCv = NG_Cal.RGAS * dCvo + ptDetail.dCvr;
            double dCp = dCv + dT * ptDetail.dDPdT * ptDetail.dDPdT / (dD * dD * ptDetail.dDPdD);
            double dW2 = 1000 * dCp / dCv * ptDetail.dDPdD / ptAGA10.dMrx;
            ptAGA10.dH = dH * 1000 / ptAGA10.dMrx;
            ptAGA10.dS = dS * 1000 / ptAGA10.dMrx;
            ptAGA10.dCp = dCp * 1000 / ptAGA10.dMrx;
            ptAGA10.dCv = dCv * 1000 / ptAGA10.dMrx;
            ptAGA10.dk = dCp / dCv;
            ptAGA10.dSOS = Math.Sqrt(dW2);
            ptAGA10.dKappa = dW2 * ptAGA10.dRhof / ptAGA10.dPf;
        }

        /// <summary>
        /// Sets dPf and dTf to the state with enthalpy H (J/kg) and entropy S (J/(kg·K)) by Newton
        /// steps on (P, T), starting from the dPf, dTf in ptAGA10 when bUseInitial is true and from
        /// 101325 Pa, 293.15 K otherwise.
        /// </summary>
        public void HS_Mode(ref NG_Cal.GasPropsSTRUCT ptAGA10, ref Detail ptDetail, double H, double S, bool bUseInitial)
        {
            if (!bUseInitial)
            {
                ptAGA10.dPf = 101325;
                ptAGA10.dTf = 293.15;
            }
            for (int i = 0; i < NG_Cal.MAX_NUM_OF_ITERATIONS; i++)
            {
                Run(ref ptAGA10, ref ptDetail);
                double dM = ptAGA10.dMrx / 1000;  // kg/mol
                double dD = ptAGA10.dDf;
                double dT = ptAGA10.dTf;
                double dDH = (H - ptAGA10.dH) * dM;
                double dDS = (S - ptAGA10.dS) * dM;
                // Newton step: dP = D·(ΔH − T·ΔS) in kPa, then Cp·dT = ΔH − (∂H/∂P)T·dP.
                double dDP = dD * (dDH - dT * dDS);
                double dHdP = (1 - dT * ptDetail.dDPdT / (dD * ptDetail.dDPdD)) / dD;
                double dDT = (dDH - dHdP * dDP) / (ptAGA10.dCp * dM);
                ptAGA10.dPf = Inside(ptAGA10.dPf, dDP * 1000, NG_Cal.P_MIN, NG_Cal.P_MAX);
                ptAGA10.dTf = Inside(dT, dDT, NG_Cal.T_MIN, NG_Cal.T_MAX);
                if (Math.Abs(dDP * 1000) < NG_Cal.P_CHG_TOL && Math.Abs(dDT) < NG_Cal.T_CHG_TOL)
                {
                    return;
                }
            }
            ptAGA10.lStatus = NG_Cal.MAX_NUM_OF_ITERATIONS_EXCEEDED;
        }

        // x + dx, or halfway to the limit it would pass.
        private static double Inside(double x, double dx, double lo, double hi)
        {
            if (x + dx <= lo) return (x + lo) / 2;
            if (x + dx >= hi) return (x + hi) / 2;
            return x + dx;
        }
    }
}
