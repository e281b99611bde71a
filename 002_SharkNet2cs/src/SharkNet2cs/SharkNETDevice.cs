/*
 * Holds the settings of one device as a plain record with settable properties. SharkNETDevices
 * creates these records from its text and binary files and writes them back in the same field
 * order.
 */
using System;

namespace SharkNet2cs
{
    class SharkNETDevice
    {
        public int UnitNr { get; set; }
        public int UnitType { get; set; }
        public Int64 UID { get; set; }
        public string UnitName { get; set; }
        public string Description { get; set; }
        public int ComPort { get; set; }
        public int BaudRate { get; set; }
        public int UnitActive { get; set; }
        public String DatabaseName { get; set; }
        public int AnalysisDataSend { get; set; }
        public String ImageDirectory { get; set; }

        /// <summary>
        /// Copies every argument unchanged into the property of the same name. There is no
        /// validation, so the caller decides which values are meaningful.
        /// </summary>
        public SharkNETDevice(int UnitNr, int UnitType, Int64 UID, string UnitName, string Description, int ComPort, int BaudRate, int UnitActive, String DatabaseName, int AnalysisDataSend, String ImageDirectory)
        {
            this.UnitNr = UnitNr;
            this.UnitType = UnitType;
            this.UID = UID;
            this.UnitName = UnitName;
            this.Description = Description;
            this.ComPort = ComPort;
            this.BaudRate = BaudRate;
            this.UnitActive = UnitActive;
            this.DatabaseName = DatabaseName;
            this.AnalysisDataSend = AnalysisDataSend;
            this.ImageDirectory = ImageDirectory;
        }
    }
}
