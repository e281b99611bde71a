// Stand-in for Accord.Math's Haar wavelet (the package is not served here): the one member the programs call.
using System;

namespace Accord.Math.Wavelets
{
    public static class Haar
    {
        /// <summary>One step of the forward Haar transform, in place: pairwise sums in the first half,
        /// pairwise differences in the second, both scaled by 1/sqrt(2).</summary>
        public static void FWT(double[] data)
        {
            int half = data.Length / 2;
            double[] temp = new double[data.Length];
            double w = 1.0 / System.Math.Sqrt(2.0);
            for (int i = 0; i < half; i++)
            {
                temp[i] = (data[2 * i] + data[2 * i + 1]) * w;
                temp[half + i] = (data[2 * i] - data[2 * i + 1]) * w;
            }
            if (data.Length % 2 == 1)
                temp[data.Length - 1] = data[data.Length - 1];
            Array.Copy(temp, data, data.Length);
        }
    }
}
