/*
 * Keeps an ordered list of OldParameterData records and moves them between a producer buffer, a
 * typed data table and files. A producer appends to a side buffer with AddBuf, and TransferBuf
 * then replaces the main list with the buffer under a lock and raises NewData. FillDataTable
 * copies the list into a ParameterDataTable under the same lock. Save and Load write or read the
 * list either as semicolon-separated text with a separator line and a header, or as a fixed run of
 * binary fields. Load empties the list before reading.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;

namespace SharkNet2cs
{
    public class OldParameterSheetData
    {
        /// <summary>
        /// Selects the file format; its name hides System.IO.FileMode, so the binary methods spell
        /// out the IO enum in full.
        /// </summary>
        public enum FileMode
        {
            TextFile,
            BinaryFile,
        };
        /// <summary>
        /// The list that the indexer, Count, FillDataTable and the file methods read and write.
        /// </summary>
        private List<OldParameterData> ParamList = new List<OldParameterData>();
        /// <summary>
        /// Staging list filled by AddBuf; it only reaches ParamList through TransferBuf.
        /// </summary>
        private List<OldParameterData> bufferParamList = new List<OldParameterData>();
        
        /// <summary>
        /// Inside this class only TransferBuf sets this to true; readers reset it through the
        /// property once they have consumed the data.
        /// </summary>
        private bool _NewData = false;

        public int Count { get { return (ParamList.Count); } }
        public OldParameterData this[int index]
        {
            get { return (ParamList[index]); }
            set { ParamList[index] = value; }
        }

        /// <summary>
        /// Taken only by TransferBuf and FillDataTable; the other members change the lists without
        /// locking.
        /// </summary>
        private object objLock = new object();


        public bool NewData
        {
            get
            {
                return _NewData;
            }
            set
            {
                _NewData = value;
            }
        }

        public OldParameterSheetData()
        {
            _NewData = false;
        }

        public void Remove(int index)
        {
            ParamList.RemoveAt(index);
        }
        public void Clear()
        {
            ParamList.Clear();
        }
        public void ClearBuf()
        {
            bufferParamList.Clear();
        }

        /// <summary>
        /// Appends to the buffer only, so readers of the main list see nothing until TransferBuf
        /// runs.
        /// </summary>
        public void AddBuf(int ParaIndex, int ParaValue, string NameString, string ValueString, int CounterID, DateTime TimeStamp, DateTime DateTime)
        {
            bufferParamList.Add(new OldParameterData(ParaIndex, ParaValue, NameString, ValueString, CounterID, TimeStamp, DateTime));
        }

        public void TransferBuf()
        {
            lock (objLock)
            {
                // An empty buffer leaves the previous list and NewData as they were, so a transfer
                // with nothing new keeps the old data on show.
                if (bufferParamList.Count > 0)
                {
                    this.Clear();
                    // AddRange copies the buffered references into ParamList before the buffer is
                    // cleared, so clearing the buffer does not empty the list.
                    ParamList.AddRange(bufferParamList);
                    NewData = true;
                    this.ClearBuf();
                }
            }
        }


        public void Add(int ParaIndex, int ParaValue, string NameString, string ValueString, int CounterID, DateTime TimeStamp, DateTime DateTime)
        {
            Add(new OldParameterData(ParaIndex, ParaValue, NameString, ValueString, CounterID, TimeStamp, DateTime));
        }
        public void Add(OldParameterData data)
        {
            this.ParamList.Add(data);
        }
        
        /// <summary>
        /// The table is cleared first so it mirrors the list exactly; each row gets SetID,
        /// ParaIndex, ParaValue, NameString, ValueString and CounterID, and the two timestamps are
        /// not copied.
        /// </summary>
        public void FillDataTable(ref SharkNetIIDataSet.ParameterDataTable parameterdataTable)
        {
            lock (objLock)
            {
                parameterdataTable.Clear();
                for (int i = 0; i < this.Count; i++)
                {
                    SharkNetIIDataSet.ParameterRow parameterRow;
                    parameterRow = parameterdataTable.NewParameterRow();
                    parameterRow.SetID = this[i].SetID;
                    parameterRow.ParaIndex = this[i].ParaIndex;
                    parameterRow.ParaValue = this[i].ParaValue;
                    parameterRow.NameString = this[i].NameString;
                    parameterRow.ValueString = this[i].ValueString;
                    parameterRow.CounterID = this[i].CounterID;
                    
                    parameterdataTable.AddParameterRow(parameterRow);
                }

            }

        }

        /// <summary>
        /// A FileMode value other than the two listed writes nothing.
        /// </summary>
        public void Save(string fileName, FileMode fm)
        {
            if (FileMode.BinaryFile == fm)
            {
                SaveBinaryFile(fileName);
                return;
            }
            if (FileMode.TextFile == fm)
            {
                SaveTextFile(fileName);
            }
        }
        public void Load(string fileName, FileMode fm)
        {
            // The list is emptied before any check, so a missing or rejected file leaves it empty.
            this.Clear();
            if (FileMode.BinaryFile == fm)
            {
                LoadBinaryFile(fileName);
                return;
            }
            if (FileMode.TextFile == fm)
            {
                // Text is parsed only if CheckFile finds the expected header in the first three
                // lines or the file does not exist.
                if (CheckFile(fileName))
                {
                    LoadTextFile(fileName);
                }

            }
        }
        private void LoadTextFile(string FileName)
        {
            char sep = ';';

            if (File.Exists(FileName))
            {
                using (StreamReader sr = new StreamReader(FileName))
                {
                    // allow is true only for the first line, which may be a "Sep=" line. hdr stays
                    // true until the first line that is not a separator line has been read, and
                    // that line is skipped as the header. For "Sep=;", then a header, then
                    // "1;5;A;B;0;t1;t2", line one sets sep, line two clears hdr without adding
                    // anything, and line three is parsed.
                    bool allow = true;
                    bool hdr = true;

                    while (sr.Peek() >= 0)
                    {
                        bool sepset = false;

                        string line = sr.ReadLine();

                        if (allow)
                        {

                            if (line.StartsWith("Sep="))
                            {
                                string[] sepstr = line.Split('=');

                                if (sepstr.Length > 1)
                                {
                                    // Only the first character after '=' is used, so "Sep=,x"
                                    // gives ','. A bare "Sep=" keeps ';' but the line is still not
                                    // treated as the header.
                                    if ((sepstr[0].Equals("Sep")) && (sepstr[1].Length > 0))
                                    {
                                        sep = sepstr[1][0];
                                        sepset = true;
                                    }
                                }
                            }
                            else
                            {
                                allow = false;
                            }
                        }

                        if ((!sepset) && (!hdr))
                        {
                            string[] splitstr = line.Split(sep);
                            // Lines with fewer than seven fields are dropped silently and fields
                            // after the seventh are ignored. A field that Convert cannot parse
                            // throws, which ends the load with only the rows read so far.
                            if (splitstr.Length > 6)
                            {
                                Add(System.Convert.ToInt32(splitstr[0]), System.Convert.ToInt32(splitstr[1]), splitstr[2], splitstr[3],
                                    System.Convert.ToInt32(splitstr[4]), System.Convert.ToDateTime(splitstr[5]), System.Convert.ToDateTime(splitstr[6]));
                            }
                        }


                        if (!allow)
                        {
                            hdr = false;
                        }

                        // From the second line on, no separator line is recognised.
                        allow =false;
                    
                    }
                    
                }
            }
        }
        private void SaveTextFile(string FileName)
        {
            char sep = ';';
            
            // Writes the separator line, the header and then one line per record. Fields are not
            // quoted, so on load every separator splits a field, including one inside NameString
            // or ValueString.
            using (StreamWriter sw = new StreamWriter(FileName))
            {
                //write separator
                sw.WriteLine("Sep="+sep.ToString());
                sw.WriteLine("ParaIndex" + sep.ToString()+"ParaValue" + sep.ToString()+"NameString" + sep.ToString()+"ValueString" + sep.ToString()
                    +"CounterID" + sep.ToString() +"TimeStamp" + sep.ToString()+ "DateTime");

                foreach (OldParameterData data in ParamList)
                {
                    sw.Write(data.ParaIndex);
                    sw.Write(sep);
                    sw.Write(data.ParaValue);
                    sw.Write(sep);
                    sw.Write(data.NameString);
                    sw.Write(sep);
                    sw.Write(data.ValueString);
                    sw.Write(sep);
                    sw.Write(data.CounterID);
                    sw.Write(sep);
                    // Dates use the default ToString of the current culture and are read back with
                    // Convert.ToDateTime, so a text file parses only under a culture that accepts
                    // that date format.
                    sw.Write(data.TimeStamp);
                    sw.Write(sep);
                    sw.Write(data.DateTime);
                    sw.Write("\r\n");
                    
                }
            }
        }
        private void SaveBinaryFile(string fileName)
        {
            // FileMode.Create truncates an existing file. Each record is written as int, int,
            // length-prefixed string, string, int and two Int64 values from DateTime.ToBinary,
            // which keep the DateTimeKind. There is no header or record count.
            using (BinaryWriter FileWrite = new BinaryWriter(File.Open(fileName, System.IO.FileMode.Create)))
            {
                foreach (OldParameterData data in ParamList)
                {
                    FileWrite.Write(data.ParaIndex);
                    FileWrite.Write(data.ParaValue);
                    FileWrite.Write(data.NameString);
                    FileWrite.Write(data.ValueString);
                    FileWrite.Write(data.CounterID);
                    FileWrite.Write(data.TimeStamp.ToBinary());
                    FileWrite.Write(data.DateTime.ToBinary());
                }
            }
        }
        private void LoadBinaryFile(string fileName)
        {
            if (!File.Exists(fileName))
            {
                return;
            }

            using (var filereader = new BinaryReader(File.Open(fileName, System.IO.FileMode.Open)))
            {
                long position = filereader.BaseStream.Position;
                long length = filereader.BaseStream.Length;

                // Records are read until the stream position reaches its length. C# evaluates the
                // arguments left to right, which matches the write order. A cut-off final record
                // makes a read throw EndOfStreamException.
                while (position < length)
                {
                    Add(filereader.ReadInt32(),filereader.ReadInt32(),filereader.ReadString(),
                        filereader.ReadString(),filereader.ReadInt32(), 
                        DateTime.FromBinary(filereader.ReadInt64()), 
                         DateTime.FromBinary(filereader.ReadInt64()));
                    position = filereader.BaseStream.Position;
                }
            }
        }

        /// <summary>
        /// Returns true when the file does not exist, so Load goes on and LoadTextFile simply finds
        /// nothing. The expected header is built with ';', so files written with another separator
        /// fail the check.
        /// </summary>
        public bool CheckFile(string FileName)
        {
            bool retVal = false;

            char sep = ';';

            string hdr = "ParaIndex" + sep.ToString() + "ParaValue" + sep.ToString() + "NameString" + sep.ToString() +
                "ValueString" + sep.ToString() + "CounterID" + sep.ToString() + "TimeStamp" + sep.ToString() + "DateTime";

            if (File.Exists(FileName))
            {
                using (StreamReader sr = new StreamReader(FileName))
                {
                    int cnt = 0;

                    while (sr.Peek() >= 0)
                    {

                        string line = sr.ReadLine();
                        cnt++;
                        // Both sides are trimmed, so surrounding spaces are ignored, but the case
                        // must match exactly.
                        if (hdr.Trim().Equals(line.Trim()))
                        {
                            retVal = true;
                            break;
                        }
                        // At most three lines are examined, enough for an optional separator line
                        // followed by the header.
                        if (cnt > 2)
                        {
                            break;
                        }

                    }
                }
            }
            else
            {
                retVal = true;
            }

            return (retVal);
        }
    }
}
