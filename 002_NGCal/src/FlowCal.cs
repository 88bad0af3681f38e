/*
 * Static helpers for gas-flow metering: a coefficient lookup by material code, simple statistics
 * over double arrays, and conversion of volume flow between base and flowing conditions. The flow
 * conversions read Z factors and the base-condition code from an NG_Cal.GasPropsSTRUCT. They read
 * and write flows in an NG_Cal.FlowParStruct, and both structs are passed by ref so results reach
 * the caller. The helpers share no state and can be called in any order.
 */
using System;


namespace NG_Cal
{
    public class FlowCal
    {
        public double NozzleCal(ref NG_Cal.FlowParStruct flPar, ref NG_Cal.GasPropsSTRUCT ptAGA10)
        {
            return 0.0;
        }
        #region 材料线膨胀系数
        /// <summary>
        /// Maps material codes 0-14 to the coefficient for the material named in each case comment;
        /// any other code matches no case and returns 0.
        /// </summary>
        public static double CaiLiaoPzxs(int tempCaiLiao)
        {
            double dPzxs = 0;


            switch (tempCaiLiao)
            {
                case 0://铬钼（15CrMo）
                    dPzxs = 11.75;
                    break;
                case 1://铬钼钒（12CrMoV）
                    dPzxs = 11.6;
                    break;
                case 2://不锈钢0Cr18Ni9
                    dPzxs = 11.16;
                    break;
                case 3://不锈钢021Cr18Ni9
                    dPzxs = 11.59;
                    break;
                case 4://铬钢（Cr18）
                    dPzxs = 10.5;
                    break;
                case 5://碳钢（20钢）
                    dPzxs = 10;
                    break;
                case 6://硬铝
                    dPzxs = 10.2;
                    break;
                case 7://硬铜
                    dPzxs = 15.5;
                    break;
                case 8://灰铸铁
                    dPzxs = 11.5;
                    break;
                case 9://铁素体不锈钢
                    dPzxs = 10.8;
                    break;
                case 10://铜
                    dPzxs = 16.6;
                    break;
                case 11://铙
                    dPzxs = 11.4;
                    break;
                case 12://黄铜
                    dPzxs = 16.55;
                    break;
                case 13://镍铬钛合金
                    dPzxs = 17.8;
                    break;
                case 14://青铜
                    dPzxs = 17.2;
                    break;
            }

            return dPzxs;
        }

        #endregion
        #region 求数据标准偏差
        /// <summary>
        /// Returns the sample standard deviation (n-1 divisor) as a percentage of the mean and
        /// writes the mean to DataAver. Num = 0 uses the whole array, otherwise only the first Num
        /// items. With fewer than two items it returns 0 and leaves DataAver unchanged. Example:
        /// {9, 10, 11} gives mean 10, squared deviations summing to 2, sqrt(2/2) = 1, result
        /// 1*100/10 = 10.
        /// </summary>
        public static double DataEr(ref double DataAver, double[] data, int Num = 0)
        {
            double Result = 0;
            //求平均值
            int DataNum = 0;
            int i = 0;
            double Sum = 0;

            if (Num == 0)
            {
                DataNum = data.GetUpperBound(0) + 1;
            }
            else
            {
                DataNum = Num;
            }
            if (DataNum <= 1)
            {
                return Result;
            }
            Sum = 0;
            for (i = 0; i <= DataNum - 1; i++)
            {
                Sum = Sum + data[i];
            }
            DataAver = Sum / DataNum;

            Sum = 0;
            for (i = 0; i <= DataNum - 1; i++)
            {
                Sum = Sum + Math.Pow((data[i] - DataAver), 2);
            }
            Sum = Math.Sqrt(Sum / (DataNum - 1));

            Result = Sum * 100 / DataAver;
            // 不确定度计算结束返回 不确定度

            return Result;
        }
        #endregion
        #region 平均值
        /// <summary>
        /// Arithmetic mean of every element; an empty array gives 0/0, which is NaN.
        /// </summary>
        public static double DataAVG(double[] data)
        {
            //求平均值
            double Result = 0;
            int DataNum;
            int i;
            double Sum;

            Result = 0;
            DataNum = data.GetUpperBound(0) + 1;
            Sum = 0;
            for (i = 0; i <= DataNum - 1; i++)
            {
                Sum = Sum + data[i];
            }
            Result = Sum / DataNum;

            return Result;
        }
        #endregion
        #region 排序
        /// <summary>
        /// Bubble-sorts the caller's array in place into descending order, returns element 0 as the
        /// maximum and writes the last element to NumMin. Example: {3, 1, 2} becomes {3, 2, 1},
        /// returning 3 with NumMin = 1. An empty array has upper bound -1, so the final indexing
        /// throws.
        /// </summary>
        public static double GetMax(double[] MyArray, ref double NumMin)
        {
            int NumFor;
            int NumFor2;
            double NumChange;

            for (NumFor = 0; NumFor < MyArray.GetUpperBound(0); NumFor++)
            {
                for (NumFor2 = MyArray.GetUpperBound(0); NumFor2 > NumFor; NumFor2--)
                {
                    if (MyArray[NumFor2] >= MyArray[NumFor2 - 1])
                    {
                        NumChange = MyArray[NumFor2];
                        MyArray[NumFor2] = MyArray[NumFor2 - 1];
                        MyArray[NumFor2 - 1] = NumChange;

                    }
                }
            }
            NumMin = MyArray[MyArray.GetUpperBound(0)];
            return MyArray[0];
        }
        #endregion
        #region 流量计算 标准流量 = 体积流量*压力*温度  Qf = Qb * Pb * Tf * Zf / Pf / Tb / Zb
        /// <summary>
        /// Qf = Qb * Pb * Tf * Zf / (Pf * Tb * Zb), stored in flPar.dVFlowf and returned. Pb is
        /// 0.101325 and Tb is in kelvin, so dPf must be absolute pressure in the same unit and dTf
        /// must be in kelvin. Example with dCbtj 1 and Zf = Zb: Qb 100, Pf 1.01325, Tf 288.15 gives
        /// 100 * 0.101325 / 1.01325 = 10.
        /// </summary>
        public static double FlowConvert_BaseToWork(ref NG_Cal.FlowParStruct flPar, ref NG_Cal.GasPropsSTRUCT ptAGA10)
        {
            double dPb=0;
            double dTb=0;

            try
            {
                // A zero Z returns 0 here and leaves dVFlowf untouched.
                if (ptAGA10.dZf == 0||ptAGA10.dZb==0)
                {
                    return 0;
                }
                // A code outside 0-3 leaves dPb at 0, so the computed flow is 0.
                switch (ptAGA10.dCbtj)
                {
                    case 0:
                        dPb = 0.101325;
                        dTb = 273.15;
                        break;
                    case 1:
                        dPb = 0.101325;
                        dTb = 273.15 + 15;
                        break;
                    case 2:
                        dPb = 0.101325;
                        dTb = 293.15;
                        break;
                    case 3:
                        dPb = 0.10155981;
                        dTb = 288.7055555;
                        break;
                }
                flPar.dVFlowf = flPar.dVFlowb  * (dPb * flPar.dTf * ptAGA10.dZf) / (flPar.dPf * dTb * ptAGA10.dZb);
                return flPar.dVFlowf;
            }
            catch (Exception)
            {
                return 0;
            }
        }
        /// <summary>
        /// Inverse of FlowConvert_BaseToWork: Qb = Qf * Pf * Tb * Zb / (Pb * Tf * Zf), written to
        /// flPar.dVFlowb, with the same codes and units. A zero Zf or an unknown dCbtj makes the
        /// divisor zero; double division then gives infinity or NaN instead of throwing, so that
        /// case never reaches the catch.
        /// </summary>
        public static double FlowConvert_WorkToBase(ref NG_Cal.FlowParStruct flPar, ref NG_Cal.GasPropsSTRUCT ptAGA10)
        {
            double dPb=0;
            double dTb=0;
            try
            {
                switch (ptAGA10.dCbtj)
                {
                    case 0:
                        dPb = 0.101325;
                        dTb = 273.15;
                        break;
                    case 1:
                        dPb = 0.101325;
                        dTb = 273.15 + 15;
                        break;
                    case 2:
                        dPb = 0.101325;
                        dTb = 293.15;
                        break;
                    case 3:
                        dPb = 0.10155981;
                        dTb = 288.7055555;
                        break;
                }
                flPar.dVFlowb = flPar.dVFlowf * (flPar.dPf * dTb * ptAGA10.dZb) / (dPb * flPar.dTf * ptAGA10.dZf);
                return flPar.dVFlowb;
            }
            catch (Exception)
            {
                return 0;
            }
        }
        #endregion

    }
}
