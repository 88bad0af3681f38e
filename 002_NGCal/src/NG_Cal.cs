/*
 * Defines the data model and entry points for natural-gas property calculations. FlowParStruct
 * carries meter, pipe and flow inputs and results, and GasPropsSTRUCT carries composition, state
 * and computed gas properties. The class keeps one Detail and one Therm instance that NG_Cal_Init
 * creates and NG_Cal_UnInit drops, and SOS and Crit re-create them when either is null. SOS sets
 * base conditions and runs Therm to fill the property struct. Crit iterates Therm at constant
 * entropy to derive dCstar, then restores the flowing state and reruns Therm and GB11062.
 */
using System;

namespace NG_Cal
{
    public class NG_Cal
    {
        #region 参数品质常数定义
        /// <summary>
        /// Value type: copies duplicate the scalars but share the dNG_Compents array. FlowCal's
        /// conversions read dPf, dTf, dVFlowb and dVFlowf from it.
        /// </summary>
        public struct FlowParStruct
        {
            public long dCalbz;
            public long dZcalbz;         // 1是AGA8 0是>3Mpa修正支取
            public long dPb_M;           // 参考压力单位 0=MPa 1 = KPa
            public long dTb_M;           // 参考温度单位 0=C  =1 k
            public long dPb_E;           // 标况下K或Pa
            public long dTb_E;
            public double dPatm;         // 大气压
            public double dPatmUnit;      // 大气压
            public double[] dNG_Compents;       // 成分
            public long dMeterType;        //  节流元件类型 PROS_DataHandle
            public long dCoreType;            // 取压方式   PROS_DataHandle
            public long dPtmode;              // 计量方式   PROS_DataHandle
            public long dPipeType;            // 管道类型   PROS_DataHandle
            public double dPipeD;             // 管道直径   MM
            public long dLenUnit;             // 管道直径单位   米、毫米 0,1
            public double dPipeDtemp;         // 管道平均温度时直径   MM
            public long dPileDtempUint;     // 管道平均温度直径单位
            public long dPipeMaterial;        // 管道材料  PROS_DataHandle
            public double dOrificeD;          // 孔板直径      MM
            public long dOrificeUnit;         // 孔板直径单位   米、毫米 0,1
            public double dOrificeDtemp;      // 孔板平均温度时直径  MM
            public long dOrificeDtempUnit;    // 孔板平均温度时直径单位   米、毫米 0,1
            public long dOrificeMaterial;     // 孔板材料    PROS_DataHandle
            public long dOrificeSharpness;    // 孔板尖锐度
            public double dOrificeRk;         // 孔板入口边缘粗糙度 RK
            public long dOrificeRkLenUint;     // 孔板入口边缘计算单位 LenUnit;
            public double dPf;                // 工况压力
            public long dPfUnit;              // 工况压力单位
            public double dPfType;            // 工况压力类型
            public double dTf;                // 工况温度
            public double dTfUnit;            // 工况温度单位
            public double dDp;                // 差压
            public double dDpUnit;            // 差压单位
            public double dVFlowUnit;             // 体积流量单位
            public double dMFlowUnit;             // 质量流量单位
            public double dEFlowUnit;             // 能量流量单位
            public double dCd;                // 排泄系数
            public double dMeterFactor;       // 仪表系数
            public double dPulseNum;          // 脉冲数
            public double dVFlowMax;          //流量上限
            public double dVFlowMin;          // 流量下限
            public double dVFlowCon;          // 流量切换点
            public double dPfRange;           // 流压量程
            public double dDpRange;           // 压差量程
            public double dTfRange;           // 工况温度量程

            //计算结果
            public double dE;                 // 流速系数 KE
            public double dFG;                // 基本尺寸系数
            public double dFT;                // 热膨胀系数修正系数
            public double dDViscosity;        // 动力粘度
            public double dDExpCoefficient;   //等熵指数
            public double dRnPipe;            //雷诺数
            public double dBk;                //节流孔口广积比
            public double dRoughNessPipe;     // 管道粗糙度
            public double dCdCorrect;         // 流出系数修正值
            public double dCdNozell;          // 喷嘴用流出系数
            public double dVFlowb;            // 体积流量
            public double dVFlowf;            // 工况体积流量
            public double dMFlowb;            // 质量流量
            public double dEFlowb;            // 能量流量

            public double dVelocityFlow;      // 孔管流速
            public double dPressLost;         // 压力损失
        }

        /// <summary>
        /// Also a value type whose mixture arrays are shared between copies. dCbtj picks base
        /// conditions in SOS and FlowCal; dSOS, dS, dH, dRhof, dKappa and dCstar are read or
        /// written by SOS, Crit and Cperf.
        /// </summary>
        public struct GasPropsSTRUCT // 物性参数
        {
            public long lStatus;        // 状态
            public bool bForceUpdate;   // 更新
            public double[] adMixture;
            public double[] adMixtureV;
            public double[] adMixtureD;

            public long dCbtj;          // 标定条件
            public double dPb;          // 标况下大气压
            public double dTb;          // 标况下温度
            public double dPf;          // 工况压力
            public double dTf;          // 工况温度
            public double dMrx;         // 分子系数
            public double dZb;          // 标况下Z
            public double dZf;          // 工况下Z
            public double dFpv;         // 可压缩系数
            public double dDb;
            public double dDf;
            public double dRhob;        // 标况密度
            public double dRhof;        // 工况密度
            public double dRD_Ideal;    // 理想气体密度比
            public double dRD_Real;
            public double dHo;
            public double dH;
            public double dS;
            public double dCpi;
            public double dCp;          // 定压比热容
            public double dCv;          // 定容比热容
            public double dk;           // 绝热指数
            public double dKappa;       // 等熵指数
            public double dSOS;         // 声速
            public double dCstar;       // 临界常数
            public double dHhvMol;      // 摩尔高发热量
            public double dLhvMol;
            public double dHhvv;        // 体积高发热量
            public double dLhvv;
            public double dHhvm;        // 质发热量高
            public double dLhvm;

            public double dZb11062;
            public double dRhob11062;
            public double dRhof11062;
            public double dRD_Ideal11062;
            public double dRD_Real11062;
            public double dWobbeIndex;    // 华白数
            public double Pc;      // 临界压力
            public double TC;      // 临界温度
            public double Bzsx;    // 标准上限
            public double Bzxx;    // 标准下限
            public double TotalC;  // 总碳数
            public double C2;      // C2及重烃
            public double C2j;     // C2及碳含量mol
            public double C3j;     // C3及碳含量mol
            public double C4j;     // C4及碳含量
            public double C5j;     // C5量含量
            public double C6j;     // C6量含量
            public double C3C4;
        }

        #endregion
        #region  变量定义
        /// <summary>
        /// Status codes: Init returns NG_Cal_INITIALIZED on success, and Crit stores
        /// MEMORY_ALLOCATION_ERROR in lStatus when re-initialising fails.
        /// </summary>
        public const int NORMAL = 9000;
        public const int NG_Cal_INITIALIZED = 9001;
        public const int MEMORY_ALLOCATION_ERROR = 9002;
        public const int GENERAL_CALCULATION_FAILURE = 9003;
        public const int MAX_NUM_OF_ITERATIONS_EXCEEDED = 9004;
        public const int NEGATIVE_DENSITY_DERIVATIVE = 9005;
        public const int MAX_DENSITY_IN_BRAKET_EXCEEDED = 9006;
        /// <summary>
        /// Equals the 21 names in gascomp, numbered 0 to 20.
        /// </summary>
        public const int NUMBEROFCOMPONENTS = 21;
        /// <summary>
        /// Crit's loop counts Num from 1 while below this, so it makes at most 99 passes.
        /// </summary>
        public const int MAX_NUM_OF_ITERATIONS = 100;
        public const double P_CHG_TOL = 0.001;
        public const double T_CHG_TOL = 0.001;
        public const double P_MAX = 1.379E8;
        public const double P_MIN = 0;
        public const double T_MAX = (273.15 + 200);
        public const double T_MIN = 143;
        /// <summary>
        /// RGASKJ is RGAS divided by 1000.
        /// </summary>
        public const double RGASKJ = 0.00831451;
        public const double RGAS = 8.31451;
        private enum gascomp
        {
            XiC1 = 0,
            XiN2,
            XiCO2,
            XiC2,
            XiC3,
            XiH2O,
            XiH2S,
            XiH2,
            XiCO,
            XiO2,
            XiIC4,
            XiNC4,
            XiIC5,
            XiNC5,
            XiNC6,
            XiNC7,
            XiNC8,
            XiNC9,
            XiNC10,
            XiHe,
            XiAr
        }
        /// <summary>
        /// Shared by SOS and Crit; both are null before NG_Cal_Init and after NG_Cal_UnInit.
        /// </summary>
        public Therm ptTherm;
        public Detail ptDetail;
        #endregion
        /// <summary>
        /// Replaces any earlier Detail and Therm with fresh objects.
        /// </summary>
        public int NG_Cal_Init()
        {
            if (null == (ptDetail = new Detail()))
            {
                return MEMORY_ALLOCATION_ERROR;
            }
            if (null == (ptTherm = new Therm()))
            {
                return MEMORY_ALLOCATION_ERROR;
            }
            return NG_Cal_INITIALIZED;
        }

        public int NG_Cal_UnInit()
        {
            ptDetail = null;
            ptTherm = null;
            return 0;
        }
        #region GB11062 国标计算
        /// <summary>
        /// Returns whatever dZb11062 currently holds and performs no calculation itself.
        /// </summary>
        public double GB11062Cal(ref NG_Cal.GasPropsSTRUCT ptAGA10)
        {
            return ptAGA10.dZb11062;
        }
        /// <summary>
        /// Runs a new GB11062 on the caller's ptAGA10 and returns flPar.dVFlowb unchanged.
        /// </summary>
        public double NGFLowCal(ref NG_Cal.GasPropsSTRUCT ptAGA10, ref NG_Cal.FlowParStruct flPar)
        {
            GB11062 g11062 = new GB11062();
            g11062.Run(ref ptAGA10);
            return flPar.dVFlowb;
        }
        #endregion
        #region 计算SOS Speed Of Sound
        /// <summary>
        /// Sets base pressure in pascals and temperature in kelvin for dCbtj 0, 1 or 2, runs Therm
        /// on the caller's struct and returns the dSOS it leaves. Other codes keep the existing dPb
        /// and dTb. FlowCal uses 0.101325 for the same base pressure.
        /// </summary>
        public double SOS(ref NG_Cal.GasPropsSTRUCT ptAGA10)
        {
            if (ptDetail == null || null == ptTherm)
            {
                NG_Cal_UnInit();
                NG_Cal_Init();
            }
            switch (ptAGA10.dCbtj)
            {
                case 0:
                    ptAGA10.dPb = 101325;
                    ptAGA10.dTb = 273.15;
                    break;
                case 1:
                    ptAGA10.dPb = 101325;
                    ptAGA10.dTb = 273.15 + 15;
                    break;
                case 2:
                    ptAGA10.dPb = 101325;
                    ptAGA10.dTb = 273.15 + 20;
                    break;
            }
            ptTherm.Run(ref ptAGA10, ref ptDetail);
            // Clears dCstar so no value from an earlier Crit call stays in the struct.
            ptAGA10.dCstar = 0;
            return ptAGA10.dSOS;
        }
        #endregion
        #region Crit 临界常数
        // CSTAR 临界参数，用4.7.3.2 PRESSURE INCREASE IN VELOCITY FORESSURE中的方法迭代，
        // 然后得到新的工况下的密度
        // The speed of sound c and isentropic, or ratio of specific heats,
        // k, are required for the pressure ratio. The fluid density is needed at the appropriate
        // pressure in the diffuser, and the efficiency k c must be supplied to calculate this.
        // As the specific isentropic enthalpy change along a line of constant entropy (s
        // constant) on a Mollier chart can be obtained as:
        public double Crit(ref NG_Cal.GasPropsSTRUCT ptAGA10, double dPlenumVelocity)
        {
            double H2Guess;
            double S;
            double H1;
            double BasePressure;
            double BaseTemperature;
            double SmallNumber = 1;
            double Y;
            // If the re-created objects fail to initialise, Crit returns 0 with lStatus set to
            // MEMORY_ALLOCATION_ERROR.
            if (ptDetail == null || null == ptTherm)
            {
                NG_Cal_UnInit();
                if (NG_Cal_INITIALIZED != NG_Cal_Init())
                {
                    ptAGA10.lStatus = MEMORY_ALLOCATION_ERROR;
                    return 0;
                }
            }
            // Fills the starting flowing state, so dSOS, dS, dH, dRhof, dPf and dZf are current
            // before they are captured below.
            ptTherm.Run(ref ptAGA10, ref ptDetail);
            H2Guess = (ptAGA10.dSOS * ptAGA10.dSOS - dPlenumVelocity * dPlenumVelocity) / 2.0; // 迭代的始值
            S = ptAGA10.dS; H1 = ptAGA10.dH;
            // Saved because every loop pass overwrites the struct; the final dCstar divides by
            // these starting values.
            double fRhoOld = ptAGA10.dRhof;
            double fPOld = ptAGA10.dPf;
            double fZOld = ptAGA10.dZf;

            BasePressure = ptAGA10.dPf;
            BaseTemperature = ptAGA10.dTf;
            Y = 10;
            // Each pass asks HS_Mode for the state at enthalpy H1 - H2Guess and starting entropy
            // S, reruns Therm, and rebuilds H2Guess from the new speed of sound. It stops when two
            // successive guesses differ by less than SmallNumber (1).
            for (int Num = 1; Num < MAX_NUM_OF_ITERATIONS; Num++)
            {
                ptTherm.HS_Mode(ref ptAGA10, ref ptDetail, (H1 - H2Guess), S, true);  // 求H2?参数求p1,T1,Z1...,SOS.
                ptTherm.Run(ref ptAGA10, ref ptDetail);   // 求H2?参数求p2,T2,Z2...
                Y = H2Guess;
                H2Guess = (ptAGA10.dSOS * ptAGA10.dSOS - dPlenumVelocity * dPlenumVelocity) / 2.0; // 迭代的始值
                if (System.Math.Abs(Y - H2Guess) < SmallNumber)
                    break;
            }
            // dCstar = rho * c at the iterated state divided by sqrt(rho0 * P0 * Z0) of the
            // starting state.
            ptAGA10.dCstar = ptAGA10.dRhof * ptAGA10.dSOS / System.Math.Sqrt(fRhoOld * fPOld * fZOld);
            // 重新初始化
            ptAGA10.dPf = BasePressure;
            // Restoring Pf and Tf and rerunning Therm and GB11062 makes every other property
            // describe the flowing state again; only dCstar keeps the iterated result.
            ptAGA10.dTf = BaseTemperature;
            // 状态方程计算,重置工况参数工况压力，温度对应的参数
            ptTherm.Run(ref ptAGA10, ref ptDetail);
            // 算出标况参数
            GB11062 GB = new GB11062();
            GB.Run(ref ptAGA10);
            return ptAGA10.dCstar;
        }
        /// <summary>
        /// Returns sqrt(k * (2/(k+1))^((k+1)/(k-1))) with k = dKappa. Example k = 1.3: Y = 0.8696,
        /// exponent 7.667, Y^7.667 is about 0.3425, times 1.3 gives 0.4453, whose square root is
        /// about 0.667.
        /// </summary>
        private double Cperf(ref NG_Cal.GasPropsSTRUCT ptAGA10)
        {
            double k, Y, pt;

            k = ptAGA10.dKappa;           // CP / Cv
            Y = 2 / (k + 1);
            pt = (k + 1) / (k - 1);

            return System.Math.Sqrt(k * (System.Math.Pow(Y, pt)));
        }
        #endregion
        #region CRi Crit Ri
        /// <summary>
        /// Divides Cperf by sqrt(dZf); with k = 1.3 and Zf = 0.9 this is 0.667 / 0.9487, about
        /// 0.703.
        /// </summary>
        private double CRi(ref NG_Cal.GasPropsSTRUCT ptAGA10)
        {
            double result;

            result = Cperf(ref ptAGA10) / System.Math.Sqrt(ptAGA10.dZf);
            return result;
        }
        #endregion
    }
}
