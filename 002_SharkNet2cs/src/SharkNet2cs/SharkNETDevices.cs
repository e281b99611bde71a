/*
 * Keeps an in-memory list of device records and moves it to and from disk in one of two formats.
 * The text format has a separator line, then a header row, then one row per device. The binary
 * format has the same eleven fields per device, with no header. Every load empties the list first,
 * then refills it through Add. The overloads without a file name build the path from the
 * SHARKNET2_LIGHT_DIRECTORY environment variable and the DEFAULT_* names. They can also push the
 * result into a DataGridView through FillDataGridView.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

namespace SharkNet2cs
{
    class SharkNETDevices
    {
        /// <summary>
        /// Nested on purpose with the same name as System.IO.FileMode. That is why the File.Open
        /// calls below must write System.IO.FileMode out in full.
        /// </summary>
        public enum FileMode { TextFile, BinaryFile };

        /// <summary>
        /// Entries stay in insertion or file order. Duplicate UnitNr values are accepted, and
        /// lookups by unit number act on the first match only.
        /// </summary>
        List<SharkNETDevice> DeviceList = new List<SharkNETDevice>();

        /// <summary>
        /// These are public and writable, so changing them redirects the Save and Load overloads
        /// that take no file name.
        /// </summary>
        public string DEFAULT_BIN_FILENAME = "devices.bin";
        public string DEFAULT_CSV_FILENAME = "devices.csv";

        public int Count
        {
            get { return DeviceList.Count; }
        }

        /// <summary>
        /// Index bounds are checked by List&lt;T&gt;, so an out-of-range index throws instead of
        /// returning null.
        /// </summary>
        public SharkNETDevice this[int index]
        {
            get { return DeviceList[index]; }
            set { DeviceList[index] = value; }
        }

        public void Remove(int index)
        {
            DeviceList.RemoveAt(index);
        }
        
        /// <summary>
        /// Loescht Devices Eintrag mit der Unit-Nummer
        /// </summary>
        public void RemoveUnit(int UnitNr)
        {
            // The loop stops at the first match, so only one entry is removed even when several
            // share the UnitNr. Stopping also keeps the loop from using indices shifted by
            // RemoveAt.
            for (int i = 0; i < Count; i++)
            {
                if (this[i].UnitNr == UnitNr)
                {
                    Remove(i);
                    break;
                }
            }
        }

        /// <summary>
        /// Löscht alle Devices Einträge
        /// </summary>
        public void Clear()
        {
            DeviceList.Clear();
        }

        /// <summary>
        /// Holt den Unitnamen mit der entsprechenden Unitnummer
        /// </summary>
        public string GetUnitName(int UnitNr)
        {
            // When no entry matches, the method returns this empty string rather than null.
            String UnitName = string.Empty;

            for (int i = 0; i < Count; i++)
            {
                if (this[i].UnitNr == UnitNr)
                {
                    UnitName = this[i].UnitName;
                    break;
                }
            }

            return UnitName;
        }

        /// <summary>
        /// Speichert Devices Einträge
        /// </summary>
        /// <param name="fm">Filetype</param>
        /// <param name="dgv">Fill Data GridView</param>
        public void Save(FileMode fm, DataGridView dgv = null)
        {
            // If the variable is not set, GetEnvironmentVariable returns null and the
            // concatenation yields just "\\". The file then resolves to the root of the current
            // drive, for example "\devices.csv".
            String m_path = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "\\";

            if (FileMode.BinaryFile == fm)
            {
                SaveBinaryFile(m_path + DEFAULT_BIN_FILENAME);
            }
            else if (FileMode.TextFile == fm)
            {
                SaveTextFile(m_path + DEFAULT_CSV_FILENAME);
            }

            // The grid is refilled only after the write has finished. An exception from writing
            // skips this refresh.
            if (dgv != null) FillDataGridView(dgv);
        }

        /// <summary>
        /// Speichert Devices Einträge
        /// </summary>
        public void Save(string fileName, FileMode fm)
        {
            if (FileMode.BinaryFile == fm)
            {
                SaveBinaryFile(fileName);
            }
            else if (FileMode.TextFile == fm)
            {
                SaveTextFile(fileName);
            }
        }
        
        /// <summary>
        /// Laden von Devices Einträge
        /// </summary>
        public void Load(FileMode fm, DataGridView dgv = null)
        {
            // The directory is resolved the same way as in Save, so a Save followed by a Load with
            // the same FileMode round-trips through the same file.
            String m_path = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "\\";

            // Clearing first means that a failed format check, or a missing file, leaves the list
            // empty instead of keeping old entries.
            Clear();

            // Only the text format gets a header check. A binary file is trusted to match the
            // field layout of SaveBinaryFile.
            if (FileMode.BinaryFile == fm)
            {
                LoadBinaryFile(m_path + DEFAULT_BIN_FILENAME);
            }
            else if (FileMode.TextFile == fm)
            {
                if (CheckFile(m_path + DEFAULT_CSV_FILENAME))
                {
                    LoadTextFile(m_path + DEFAULT_CSV_FILENAME);
                }
                else
                {
                    MessageBox.Show(Properties.Resources.DeviceLoadFileErrorMessage);
                }
            }

            if (dgv != null) FillDataGridView(dgv);
        }
        
        /// <summary>
        /// Laden von Devices Einträge
        /// </summary>
        public void Load(string fileName, FileMode fm)
        {
            Clear();

            if (FileMode.BinaryFile == fm)
            {
                LoadBinaryFile(fileName);
            }
            else if (FileMode.TextFile == fm)
            {
                if (CheckFile(fileName))
                {
                    LoadTextFile(fileName);
                }
                else
                {
                    MessageBox.Show(Properties.Resources.DeviceLoadFileErrorMessage);
                }
            }
        }

        /// <summary>
        /// Lädt files
        /// </summary>
        private void LoadTextFile(string FileName)
        {
            // This default applies when the file has no "Sep=" line. A "Sep=" line replaces it
            // with the first character after the '='.
            char m_Separator = ';';

            if (File.Exists(FileName))
            {
                using (StreamReader sr = new StreamReader(FileName))
                {
                    bool firstLine = true;
                    bool headerLine = true;

                    // Peek returns -1 at end of stream, so the loop reads until every line has
                    // been consumed.
                    while (sr.Peek() >= 0) 
                    {
                        bool bTrenner = false;
                        string st = sr.ReadLine();
                        // Only the first physical line may be a separator declaration. A line
                        // "Sep=" with nothing after the '=' leaves bTrenner false, and the line is
                        // then skipped as if it were the header.
                        if (firstLine)
                        {
                            if (st.StartsWith("Sep="))
                            {
                                string[] strSeperator = st.Split(new char[] { '=' });

                                if (strSeperator.Length > 1)
                                {
                                    if (strSeperator[0].Equals("Sep"))
                                    {
                                        if (strSeperator[1].Length > 0)
                                        {
                                            m_Separator = strSeperator[1][0];
                                            bTrenner = true;
                                        }
                                    }
                                }
                            }
                            else
                                firstLine = false;
                        }

                        if ((bTrenner == false) && (headerLine == false))
                        {
                            string[] splTab = st.Split(new char[] { m_Separator });

                            // Rows with fewer than 11 fields are ignored silently, and fields
                            // after the eleventh are dropped. Numeric columns go through Convert,
                            // which throws FormatException on non-numeric text. That exception is
                            // not caught here, so it ends the load with the rows read so far.
                            if (splTab.Length > 10)
                            {
                                Add(Convert.ToInt32(splTab[0]), Convert.ToInt32(splTab[1]), Convert.ToInt64(splTab[2]), splTab[3], splTab[4], Convert.ToInt32(splTab[5]), Convert.ToInt32(splTab[6]), Convert.ToInt32(splTab[7]), splTab[8], Convert.ToInt32(splTab[9]), splTab[10]);
                            }
                        }

                        // headerLine is cleared only once a line has been handled with firstLine
                        // already false. This keeps it true across the "Sep=" line, so the real
                        // header is still skipped.
                        if (firstLine == false)
                            headerLine = false;

                        firstLine = false;
                    }
                }
            }
        }

        /// <summary>
        /// Speichert Devices Einträge
        /// </summary>
        /// <param name="FileName">File Name</param>
        private void SaveTextFile(String FileName)
        {
            // Writing the separator line first lets LoadTextFile read the separator back. Values
            // are written without quoting, so a value that contains ';' splits into extra columns
            // when reloaded.
            char m_Separator = ';';

            // This StreamWriter constructor overwrites any existing file rather than appending to
            // it.
            using (StreamWriter sw = new StreamWriter(FileName))
            {
                sw.WriteLine("Sep=" + m_Separator.ToString());
                // This text must stay identical to DevicesHeader in CheckFile. Otherwise Load
                // rejects files written here.
                sw.WriteLine("UnitNr" + m_Separator.ToString() +
                             "UnitType" + m_Separator.ToString() +
                             "UID" + m_Separator.ToString() +
                             "UnitName" + m_Separator.ToString() +
                             "Description" + m_Separator.ToString() +
                             "ComPort" + m_Separator.ToString() +
                             "BaudRate" + m_Separator.ToString() +
                             "UnitActive" + m_Separator.ToString() +
                             "DatabaseName" + m_Separator.ToString() +
                             "AnalysisDataSend" + m_Separator.ToString() +
                             "ImageDirectory");

                foreach (SharkNETDevice dev in DeviceList)
                {
                    sw.Write(dev.UnitNr);
                    sw.Write(m_Separator);
                    sw.Write(dev.UnitType);
                    sw.Write(m_Separator);
                    sw.Write(dev.UID);
                    sw.Write(m_Separator);
                    sw.Write(dev.UnitName);
                    sw.Write(m_Separator);
                    sw.Write(dev.Description);
                    sw.Write(m_Separator);
                    sw.Write(dev.ComPort);
                    sw.Write(m_Separator);
                    sw.Write(dev.BaudRate);
                    sw.Write(m_Separator);
                    sw.Write(dev.UnitActive);
                    sw.Write(m_Separator);
                    sw.Write(dev.DatabaseName);
                    sw.Write(m_Separator);
                    sw.Write(dev.AnalysisDataSend);
                    sw.Write(m_Separator);
                    sw.Write(dev.ImageDirectory);
                    // Each row ends with an explicit CRLF instead of WriteLine, so the line ending
                    // does not depend on the platform newline.
                    sw.Write("\r\n");
                }
            }
        }

        /// <summary>
        /// Lädt ein File
        /// </summary>
        private void LoadBinaryFile(string fileName)
        {
            if (File.Exists(fileName))
            {
                // There is no header or count, so records are read until the stream position
                // reaches the file length. A truncated last record makes ReadInt32 or ReadString
                // throw EndOfStreamException.
                using (BinaryReader reader = new BinaryReader(File.Open(fileName, System.IO.FileMode.Open)))
                {
                    long pos = reader.BaseStream.Position;
                    long length = reader.BaseStream.Length;

                    while (pos < length)
                    {
                        // C# evaluates arguments left to right, so the reads run in exactly the
                        // order SaveBinaryFile writes them. Any change to one method's field order
                        // must be copied to the other.
                        Add(reader.ReadInt32(), reader.ReadInt32(), reader.ReadInt64(), reader.ReadString(), reader.ReadString(), reader.ReadInt32(), reader.ReadInt32(), reader.ReadInt32(), reader.ReadString(), reader.ReadInt32(), reader.ReadString());
                        pos = reader.BaseStream.Position;
                    }
                }
            }
        }

        /// <summary>
        /// Speichert Devices Einträge
        /// </summary>
        private void SaveBinaryFile(string fileName)
        {
            // FileMode.Create truncates an existing file. Strings are written length-prefixed, and
            // BinaryWriter.Write(string) rejects null, so every string property must be non-null
            // here.
            using (BinaryWriter writer = new BinaryWriter(File.Open(fileName, System.IO.FileMode.Create)))
            {
                foreach (SharkNETDevice dev in DeviceList)
                {
                    writer.Write(dev.UnitNr);
                    writer.Write(dev.UnitType);
                    writer.Write(dev.UID);
                    writer.Write(dev.UnitName);
                    writer.Write(dev.Description);
                    writer.Write(dev.ComPort);
                    writer.Write(dev.BaudRate);
                    writer.Write(dev.UnitActive);
                    writer.Write(dev.DatabaseName);
                    writer.Write(dev.AnalysisDataSend);
                    writer.Write(dev.ImageDirectory);
                }
            }
        }

        /// <summary>
        /// True = Format ist OK
        /// False = Format Fehler
        /// </summary>
        public bool CheckFile(String FileName)
        {
            bool bOk = false;
            char m_Separator = ';';
            
            // This must match the header line that SaveTextFile writes, field for field.
            String DevicesHeader = "UnitNr"+ m_Separator.ToString() +
                                   "UnitType" + m_Separator.ToString() +
                                   "UID" + m_Separator.ToString() +
                                   "UnitName" + m_Separator.ToString() +
                                   "Description" + m_Separator.ToString() +
                                   "ComPort" + m_Separator.ToString() +
                                   "BaudRate" + m_Separator.ToString() +
                                   "UnitActive" + m_Separator.ToString() +
                                   "DatabaseName" + m_Separator.ToString() +
                                   "AnalysisDataSend" + m_Separator.ToString() + 
                                   "ImageDirectory";

            // A missing file counts as valid. Load then calls LoadTextFile, which finds no file
            // and adds nothing, so no error message is shown.
            if (File.Exists(FileName))
            {
                using (StreamReader sr = new StreamReader(FileName))
                {
                    int iPos=0;
                    while (sr.Peek() >= 0)
                    {
                        string st = sr.ReadLine();
                        iPos++;
                        // Both sides are trimmed, so trailing spaces or a stray '\r' still match.
                        // The comparison uses ';' even when the file declares another separator,
                        // so such files fail this check.
                        if (DevicesHeader.Trim().Equals(st.Trim()))
                        {
                            bOk = true;
                            break;
                        }
                        if (iPos > 2)
                            break;
                    }
                }
            }
            else
                bOk = true;
            return bOk;
        }

        /// <summary>
        /// Creates Devices Eintrag
        /// </summary>
        public void Add(int UnitNr, int UnitType, Int64 UID, string UnitName, string Description, int ComPort, int BaudRate, int UnitActive, String DatabaseName, int AnalysisDataSend, String ImageDirectory)
        {
            // There is no duplicate check, so adding a UnitNr that already exists creates a second
            // entry.
            AddDevice(CreateDevice(UnitNr, UnitType, UID, UnitName, Description, ComPort, BaudRate, UnitActive, DatabaseName, AnalysisDataSend, ImageDirectory));
        }

        /// <summary>
        /// Fügt ein Eintrag in DeviceList an
        /// </summary>
        private void AddDevice(SharkNETDevice dev)
        {
            DeviceList.Add(dev);
        }

        /// <summary>
        /// Creates Devices Eintrag
        /// </summary>
        private SharkNETDevice CreateDevice(int UnitNr, int UnitType, Int64 UID, string UnitName, string Description, int ComPort, int BaudRate, int UnitActive, String DatabaseName, int AnalysisDataSend, String ImageDirectory)
        {
            return new SharkNETDevice(UnitNr, UnitType, UID, UnitName, Description, ComPort, BaudRate, UnitActive, DatabaseName, AnalysisDataSend, ImageDirectory);
        }

        /// <summary>
        /// Fülle DataGridView
        /// </summary>
        public void FillDataGridView(DataGridView dgv)
        {
            try
            {
                // The grid is unbound first so its rows can be cleared and then added by hand
                // instead of coming from a data source.
                dgv.DataSource = null;
                dgv.Rows.Clear();

                for (int i = 0; i < Count; i++)
                {
                    int iPos = dgv.Rows.Add();
                    // Cells are looked up by column name, so these columns must exist in the
                    // grid's designer layout. UID and ImageDirectory have no column and are not
                    // shown.
                    dgv.Rows[iPos].Cells["dataGridViewTextBoxColumn13"].Value = this[i].UnitNr;
                    dgv.Rows[iPos].Cells["dataGridViewTextBoxColumn14"].Value = this[i].UnitName;
                    dgv.Rows[iPos].Cells["dataGridViewTextBoxColumn15"].Value = this[i].Description;
                    dgv.Rows[iPos].Cells["dataGridViewTextBoxColumn17"].Value = this[i].ComPort;
                    dgv.Rows[iPos].Cells["dataGridViewTextBoxColumn18"].Value = this[i].BaudRate;
                    dgv.Rows[iPos].Cells["dataGridViewTextBoxColumn16"].Value = this[i].UnitType;
                    dgv.Rows[iPos].Cells["UnitActive"].Value = this[i].UnitActive;
                    dgv.Rows[iPos].Cells["DatabaseName"].Value = this[i].DatabaseName;
                    // AnalysisDataSend is shown in the column named DiagnosticActiv.
                    dgv.Rows[iPos].Cells["DiagnosticActiv"].Value = this[i].AnalysisDataSend;
                }
                dgv.Refresh();
            }
            catch
            {
                // Any failure, such as a missing column name, leaves the grid empty rather than
                // partly filled, and the exception is swallowed.
                dgv.Rows.Clear();
            }
        }
    }
}
