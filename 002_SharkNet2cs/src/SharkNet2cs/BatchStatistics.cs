/*
 * Computes weighing statistics for a batch from a table of product weight rows: class counts,
 * percentages, sums, sums of squares, means, standard deviations, min and max weight, time span,
 * tare and give-away. Calculate runs Calc and logs any exception, which can leave the fields
 * partly updated. Calc removes duplicate rows, keeps those that carry a class count or a negative
 * grade, and fills the public fields from them. It then calls Adjust, which rescales the sums to
 * the running counters stored on the last kept row, so the result follows that row's figures. The
 * private helpers do their arithmetic in decimal and return 0 when the divisor is zero.
 */
using System;
using System.Linq;

namespace SharkNet2cs
{
    public class BatchStatistics
    {
        /// <summary>
        /// Sum of the metal, over, pass, under and invalid counts, set in Calc and set again at the
        /// end of Adjust.
        /// </summary>
        public int CountTotal;
        public int CountUnder;
        public int CountPass;
        public int CountOver;
        public int CountMetal;
        public int CountInvalid;
        /// <summary>
        /// Rows with GradeProduct of 0 or more; grades above 2 count here and also in CountInvalid.
        /// </summary>
        public int CountTotalNoMetal;
        public int CountTU1Accepts;
        public int CountTU1Rejects;
        public int CountTU2Rejects;
        /// <summary>
        /// The Ratio fields are percentages from 0 to 100 of a total count, not fractions.
        /// </summary>
        public double RatioWeightsUnder;
        public double RatioWeightsPass;
        public double RatioWeightsOver;
        public double RatioWeightsMetal;
        public double RatioWeightsInvalid;
        /// <summary>
        /// Percentage of pass rows whose weight is below WeightTU1.
        /// </summary>
        public double RatioTU2TU1 = 0;
        public double RatioGiveAway;
        public double SumWeightsTotal;
        public double SumWeightsUnder;
        public double SumWeightsPass;
        public double SumWeightsOver;
        /// <summary>
        /// Sums of squares are kept with the plain sums so that GetSigmaWeights can find the
        /// deviation without revisiting rows.
        /// </summary>
        public double SumSqrWeightsTotal;
        public double SumSqrWeightsUnder;
        public double SumSqrWeightsPass;
        public double SumSqrWeightsOver;
        public double AvgWeightsTotal;
        public double AvgWeightsUnder;
        public double AvgWeightsPass;
        public double AvgWeightsOver;
        public double SigmaWeightsTotal;
        public double SigmaWeightsUnder;
        public double SigmaWeightsPass;
        public double SigmaWeightsOver;
        /// <summary>
        /// Min and max cover every kept row, including metal and invalid ones.
        /// </summary>
        public double MinWeight;
        public double MaxWeight;
        public double TareWeight;
        public double GiveAway = 0;
        /// <summary>
        /// Zero ticks is DateTime.MinValue; Calc replaces both times with the earliest and latest
        /// row times.
        /// </summary>
        public DateTime StartTime = new DateTime(0);
        public DateTime EndTime = new DateTime(0);

        /// <summary>
        /// Population standard deviation as sqrt(n·Σx² − (Σx)²)/n; for weights 10 and 12, 2·244 −
        /// 22² = 4, sqrt 2, divided by 2 gives 1. All-zero sums give 0.
        /// </summary>
        private double GetSigmaWeights(int Count, double SumSqrWeights, double SumWeights)
        {
            decimal dCount = Convert.ToDecimal(Count);
            decimal dSumWeights = Convert.ToDecimal(SumWeights);
            decimal dSumSqrProduct = dCount * Convert.ToDecimal(SumSqrWeights);
            decimal dSumSquared = dSumWeights * dSumWeights;
            decimal dRc = 0m;
            if (dCount > 0)
                dRc = Convert.ToDecimal(Math.Sqrt(Convert.ToDouble(dSumSqrProduct - dSumSquared))) / dCount;

            return Convert.ToDouble(dRc);
        }

        /// <summary>
        /// Percentage of Count in CountTotal; 3 of 12 gives 25, and a total of 0 gives 0.
        /// </summary>
        private double GetRatio(int Count, int CountTotal)
        {
            decimal dCount = Convert.ToDecimal(Count);
            decimal dCountTotal = Convert.ToDecimal(CountTotal);
            decimal dRc = 0m;
            if (dCountTotal > 0)
                dRc = (dCount * 100 / dCountTotal);

            return Convert.ToDouble(dRc);
        }

        /// <summary>
        /// Mean of a sum over a count, 0 when the count is 0.
        /// </summary>
        private double GetAvgWeights(double SumWeights, int CountTotalNoMetal)
        {
            decimal dSumWeights = Convert.ToDecimal(SumWeights);
            decimal dCountTotalNoMetal = Convert.ToDecimal(CountTotalNoMetal);
            decimal dRc = 0m;
            if (dCountTotalNoMetal > 0)
                dRc = dSumWeights / dCountTotalNoMetal;

            return Convert.ToDouble(dRc);
        }

        /// <summary>
        /// Scales a sum in proportion to a new count: a sum of 500 over 5 rows scaled to 6 rows
        /// gives 600. Returns 0 when the old count is 0.
        /// </summary>
        private double CorrectionCalc(double Value, int OldCount, int NewCount)
        {
            decimal dValue = Convert.ToDecimal(Value);
            decimal dNewCount = Convert.ToDecimal(NewCount);
            decimal dOldCount = Convert.ToDecimal(OldCount);
            decimal dRc = 0m;
            if (dOldCount > 0)
                dRc = (dValue * dNewCount) / dOldCount;

            return Convert.ToDouble(dRc);
        }

        /// <summary>
        /// Weight above nominal: packs of 101, 102 and 100 against 100 give 303 − 300 = 3.
        /// </summary>
        private double GetGiveAway(int Count, double SumWeights, double FirstWeight)
        {
            decimal dCount = Convert.ToDecimal(Count);
            decimal dSumWeights = Convert.ToDecimal(SumWeights);
            decimal dFirstWeight = Convert.ToDecimal(FirstWeight);
            return Convert.ToDouble(dSumWeights - (dCount * dFirstWeight));
        }

        /// <summary>
        /// Returns 0 when Count or FirstWeight is zero or less.
        /// </summary>
        private double GetRatioGiveAway(int Count, double SumWeights, double FirstWeight)
        {
            // The same excess as a percentage of the nominal total: 303·100/300 − 100 = 1.
            decimal dCount = Convert.ToDecimal(Count);
            decimal dSumWeights = Convert.ToDecimal(SumWeights);
            decimal dFirstWeight = Convert.ToDecimal(FirstWeight);
            decimal dRc = 0m;
            if (dFirstWeight > 0 && dCount > 0)
                dRc = (dSumWeights * 100 / (dCount * dFirstWeight)) - 100;

            return Convert.ToDouble(dRc);
        }

        public void Calc(CWDataSet.ProductWeightsDataTable pwdt)
        {
            // Derived values are reset because each is only set when its category has rows; counts
            // and sums are always set below.
            AvgWeightsTotal = 0;
            SigmaWeightsTotal = 0;
            AvgWeightsUnder = 0;
            SigmaWeightsUnder = 0;
            AvgWeightsPass = 0;
            SigmaWeightsPass = 0;
            GiveAway = 0;
            RatioGiveAway = 0;
            RatioWeightsUnder = 0;
            RatioWeightsOver = 0;
            RatioWeightsPass = 0;
            RatioWeightsMetal = 0;
            RatioWeightsInvalid = 0;
            RatioTU2TU1 = 0;

            // Rows with the same CountTotal are treated as repeats, and only the first of each
            // group in table order is kept.
            var pwdtNoDups = (from p in pwdt
                                group p by p.CountTotal into g
                                select g.First()).ToList();

            // Keeps rows that carry an under, pass or over count, or a negative grade, so metal
            // and invalid rows stay in.
            var pwdtTime = pwdtNoDups.FindAll(x =>
                                        x.CountUnder > 0 || x.CountPass > 0 || x.CountOver > 0 || x.GradeProduct < 0);

            // Min and Max on an empty list throw InvalidOperationException, which Calculate
            // catches and logs, leaving the values reset above.
            MinWeight = pwdtTime.Min(x => x.WeightProduct);
            MaxWeight = pwdtTime.Max(x => x.WeightProduct);
            StartTime = pwdtTime.Min(x => x.DateTime);
            EndTime = pwdtTime.Max(x => x.DateTime);

            #region Stats
            //All No Metal
            var dr = pwdtTime.FindAll(x => x.GradeProduct >= 0);
            // Every row with a grade of 0 or more counts here, including grades above 2.
            CountTotalNoMetal = dr.Count;
            SumWeightsTotal = dr.Sum(x => x.WeightProduct);
            SumSqrWeightsTotal = dr.Sum(x => x.WeightProduct * x.WeightProduct);

            // Under No Metal
            dr = pwdtTime.FindAll(x => x.GradeProduct == (int)ClassifyResult.Under);
            CountUnder = dr.Count;
            SumWeightsUnder = dr.Sum(x => x.WeightProduct);
            SumSqrWeightsUnder = dr.Sum(x => x.WeightProduct * x.WeightProduct);
            // An under row below both limits counts as a TU2 reject, and one below TU1 but at or
            // above TU2 as a TU1 reject; with TU1 95 and TU2 90, 88 is TU2 and 92 is TU1. Under
            // rows at or above TU1 count in neither.
            CountTU2Rejects = dr.Count(x => x.WeightProduct < x.WeightTU1 && x.WeightProduct < x.WeightTU2);
            CountTU1Rejects = dr.Count(x => x.WeightProduct < x.WeightTU1 && x.WeightProduct >= x.WeightTU2);

            // Pass
            dr = pwdtTime.FindAll(x => x.GradeProduct == (int)ClassifyResult.Okay);
            CountPass = dr.Count;
            SumWeightsPass = dr.Sum(x => x.WeightProduct);
            SumSqrWeightsPass = dr.Sum(x => x.WeightProduct * x.WeightProduct);
            // Pass rows lighter than WeightTU1 are counted as TU1 accepts.
            CountTU1Accepts = dr.Count(x => x.WeightProduct < x.WeightTU1);

            // Over
            dr = pwdtTime.FindAll(x => x.GradeProduct == (int)ClassifyResult.Over);
            CountOver = dr.Count;
            SumWeightsOver = dr.Sum(x => x.WeightProduct);
            SumSqrWeightsOver = dr.Sum(x => x.WeightProduct * x.WeightProduct);

            // Metal
            CountMetal = pwdtTime.Count(x => x.GradeProduct == -2);

            // Invalid
            CountInvalid = pwdtTime.Count(x => (x.GradeProduct < 0 || x.GradeProduct > 2) && x.GradeProduct != -2);

            // ratio calc
            if (CountMetal == 0)
            {
                // use stored value
                int i = pwdt.Count - 1;
                // With no metal row kept, the metal count is read from the last row of the
                // unfiltered table instead.
                CountMetal = pwdt[i].CountMetal;
            }

            // Every kept row adds to exactly one of metal, over, pass, under or invalid, while the
            // stored metal count from the last row may be added instead.
            CountTotal = CountMetal + CountOver + CountPass + CountUnder + CountInvalid;
            if (CountTotal > 0)
            {
                RatioWeightsUnder = GetRatio(CountUnder, CountTotal);
                RatioWeightsOver = GetRatio(CountOver, CountTotal);
                RatioWeightsPass = GetRatio(CountPass, CountTotal);
                RatioWeightsMetal = GetRatio(CountMetal, CountTotal);
                RatioWeightsInvalid = GetRatio(CountInvalid, CountTotal);
            }

            if (CountTotalNoMetal > 0)
            {
                AvgWeightsTotal = GetAvgWeights(SumWeightsTotal, CountTotalNoMetal);
                SigmaWeightsTotal = GetSigmaWeights(CountTotalNoMetal, SumSqrWeightsTotal, SumWeightsTotal);
            }

            if (CountUnder > 0)
            {
                AvgWeightsUnder = GetAvgWeights(SumWeightsUnder, CountUnder);
                SigmaWeightsUnder = GetSigmaWeights(CountUnder, SumSqrWeightsUnder, SumWeightsUnder);
            }

            if (CountPass > 0)
            {
                AvgWeightsPass = GetAvgWeights(SumWeightsPass, CountPass);
                SigmaWeightsPass = GetSigmaWeights(CountPass, SumSqrWeightsPass, SumWeightsPass);
                if (pwdtTime.Count > 0)
                {
                    // The nominal weight is taken from the first kept row and is assumed to hold
                    // for the whole batch.
                    GiveAway = GetGiveAway(CountPass, SumWeightsPass, pwdtTime[0].WeightPass);
                    RatioGiveAway = GetRatioGiveAway(CountPass, SumWeightsPass, pwdtTime[0].WeightPass);
                }
                // The divisor is CountPass, so this is the share of passes that fell below TU1.
                RatioTU2TU1 = GetRatio(CountTU1Accepts, CountPass);
            }

            if (CountOver > 0)
            {
                AvgWeightsOver = GetAvgWeights(SumWeightsOver, CountOver);
                SigmaWeightsOver = GetSigmaWeights(CountOver, SumSqrWeightsOver, SumWeightsOver);
            }

            // Tare Weight
            if (pwdtTime.Count > 0)
            {
                // Tare comes from the first kept row.
                TareWeight = pwdtTime[0].WeightTare;
            }

            // correct calculations for latest product - live data, make adjustments if data is old.
            Adjust(pwdtTime);
            #endregion
        }

        /// <summary>
        /// correct calculations for latest product - live data, make adjustments if data is old.
        /// </summary>
        /// <param name="pwdt"></param>
        private void Adjust(System.Collections.Generic.List<CWDataSet.ProductWeightsRow> pwdt)
        {
            // Index of the last kept row; it is only used inside the guard below, because an empty
            // list gives −1.
            int last = pwdt.Count - 1;
            if (pwdt.Count > 0)
            {
                // The last row holds running counters; when its pass count or total differs from
                // what was counted, the pass figures are rebuilt from the stored counts.
                if (pwdt[last].CountPass != CountPass || pwdt[last].CountTotal != CountTotal)
                {
                    // correct Pass
                    if (CountPass > 0)
                    {
                        if (pwdt[last].CountPass != CountPass)
                        {
                            // Sum and sum of squares are scaled by stored/counted, so the mean
                            // stays the same: 10 counted passes summing 1000 against a stored 12
                            // become 1200, still averaging 100.
                            SumWeightsPass = CorrectionCalc(SumWeightsPass, CountPass, pwdt[last].CountPass);
                            AvgWeightsPass = GetAvgWeights(SumWeightsPass, pwdt[last].CountPass);
                            SumSqrWeightsPass = CorrectionCalc(SumSqrWeightsPass, CountPass, pwdt[last].CountPass);
                        }
                    }
                    else
                    {
                        // With no counted pass rows there is nothing to scale from, so the sums
                        // are zeroed and the sigma below comes out as 0.
                        SumWeightsPass = 0;
                        AvgWeightsPass = 0;
                        SumSqrWeightsPass = 0;
                    }
                    if (pwdt.Count > 0)
                    {
                        // Ratio, sigma and give-away use the stored counts and the stored total,
                        // not the counted ones.
                        RatioWeightsPass = GetRatio(pwdt[last].CountPass, pwdt[last].CountTotal);
                        SigmaWeightsPass = GetSigmaWeights(pwdt[last].CountPass, SumSqrWeightsPass, SumWeightsPass);
                        GiveAway = GetGiveAway(pwdt[last].CountPass, SumWeightsPass, pwdt[0].WeightPass);
                        RatioGiveAway = GetRatioGiveAway(pwdt[last].CountPass, SumWeightsPass, pwdt[0].WeightPass);
                        // CountPass is replaced only after the calculations above, because they
                        // still need the counted value as the old count.
                        CountPass = pwdt[last].CountPass;
                    }
                }

                // correct under
                if (pwdt[last].CountUnder != CountUnder || pwdt[last].CountTotal != CountTotal)
                {
                    if (CountUnder > 0)
                    {
                        if (pwdt[last].CountUnder != CountUnder)
                        {
                            // Same proportional rescale as for pass, applied to the under sums.
                            SumWeightsUnder = CorrectionCalc(SumWeightsUnder, CountUnder, pwdt[last].CountUnder);
                            AvgWeightsUnder = GetAvgWeights(SumWeightsUnder, pwdt[last].CountUnder);
                            SumSqrWeightsUnder = CorrectionCalc(SumSqrWeightsUnder, CountUnder, pwdt[last].CountUnder);
                        }
                    }
                    else
                    {
                        SumWeightsUnder = 0;
                        AvgWeightsUnder = 0;
                        SumSqrWeightsUnder = 0;
                    }
                    if (pwdt.Count > 0)
                    {
                        RatioWeightsUnder = GetRatio(pwdt[last].CountUnder, pwdt[last].CountTotal);
                        SigmaWeightsUnder = GetSigmaWeights(pwdt[last].CountUnder, SumSqrWeightsUnder, SumWeightsUnder);
                        // Assigned last so that CorrectionCalc above used the counted value.
                        CountUnder = pwdt[last].CountUnder;
                    }
                }

                // correct over
                if (pwdt[last].CountOver != CountOver || pwdt[last].CountTotal != CountTotal)
                {
                    if (CountOver > 0)
                    {
                        if (pwdt[last].CountOver != CountOver)
                        {
                            // Same proportional rescale, applied to the over sums.
                            SumWeightsOver = CorrectionCalc(SumWeightsOver, CountOver, pwdt[last].CountOver);
                            AvgWeightsOver = GetAvgWeights(SumWeightsOver, pwdt[last].CountOver);
                            SumSqrWeightsOver = CorrectionCalc(SumSqrWeightsOver, CountOver, pwdt[last].CountOver);
                        }
                    }
                    else
                    {
                        SumWeightsOver = 0;
                        AvgWeightsOver = 0;
                        SumSqrWeightsOver = 0;
                    }
                    if (pwdt.Count > 0)
                    {
                        RatioWeightsOver = GetRatio(pwdt[last].CountOver, pwdt[last].CountTotal);
                        SigmaWeightsOver = GetSigmaWeights(pwdt[last].CountOver, SumSqrWeightsOver, SumWeightsOver);
                        CountOver = pwdt[last].CountOver;
                    }
                }

                // correct invalid
                if (pwdt[last].CountInvalid != CountInvalid || pwdt[last].CountTotal != CountTotal)
                {
                    // Invalid rows have no weight sums, so only the ratio and the count follow the
                    // stored row.
                    RatioWeightsInvalid = GetRatio(pwdt[last].CountInvalid, pwdt[last].CountTotal);
                    CountInvalid = pwdt[last].CountInvalid;
                }

                // total no metal
                int CountNoMetal = pwdt[last].CountTotal - pwdt[last].CountInvalid - pwdt[last].CountMetal;
                if (CountNoMetal != CountTotalNoMetal)
                {
                    if (CountTotalNoMetal > 0)
                    {
                        if (CountNoMetal != CountTotalNoMetal)
                        {
                            // Total sums are rescaled from the counted no-metal count to the
                            // stored one, keeping the mean.
                            SumWeightsTotal = CorrectionCalc(SumWeightsTotal, CountTotalNoMetal, CountNoMetal);
                            AvgWeightsTotal = GetAvgWeights(SumWeightsTotal, CountNoMetal);
                            SumSqrWeightsTotal = CorrectionCalc(SumSqrWeightsTotal, CountTotalNoMetal, CountNoMetal);
                        }
                    }
                    else
                    {
                        SumWeightsTotal = 0;
                        AvgWeightsTotal = 0;
                        SumSqrWeightsTotal = 0;
                    }
                    // Sigma is recomputed with the stored count even when the sums were zeroed.
                    SigmaWeightsTotal = GetSigmaWeights(CountNoMetal, SumSqrWeightsTotal, SumWeightsTotal);
                    CountTotalNoMetal = CountNoMetal;
                }
                // over calc`s overriden by last product accepted
                AvgWeightsPass = pwdt[last].WeightAvg;

                // Recomputed from the stored counts; CountMetal is left unchanged by Adjust, so
                // the metal ratio uses this new total while the other ratios used the stored
                // total.
                CountTotal = CountMetal + CountOver + CountPass + CountUnder + CountInvalid;
                RatioWeightsMetal = GetRatio(CountMetal, CountTotal);
            }
        }

        /// <summary>
        /// Entry point: runs Calc and writes any exception to the log file instead of passing it
        /// on, so fields set before the failure keep their new values.
        /// </summary>
        public void Calculate(CWDataSet.ProductWeightsDataTable pwdt)
        {
            try
            {
                Calc(pwdt);
            }
            catch(Exception ex)
            {
                Form1.LogMessageToFile("BatchStatistics.Calculate(): " + Global.GetExceptionString(ex));
            }
        }
    }
}
