/*
 * Holds one weighing result and the batch statistics at that moment as public fields.
 * WeightFileHandler copies the fields into a table row and into the CSV files.
 */
namespace SharkNet2cs
{
    using System;

    public class WeightEntry
    {
        public int countID;
        public int BatchIndex;
        /// <summary>
        /// Set when the object is created, unless the caller overwrites it.
        /// </summary>
        public DateTime dateTime = DateTime.Now;
        public int NumberProduct;
        public double WeightProduct;
        public int GradeProduct;
        public double WeightPass;
        public double WeightTU2;
        public double WeightTU1;
        public double WeightTO1;
        public double WeightTO2;
        public double WeightAvg;
        public int CountPass;
        public int CountUnder;
        public int CountOver;
        public int CountMetal;
        public int CountInvalid;
        public int CountTotal;
        public double WeightTare;
    }
}
