/*
 * Stores weighing results as semicolon-separated batch files and reads them back into a
 * ProductWeightsDataTable. Each batch index maps to WEIGHTS_<index>.csv inside a BATCHES folder
 * that covers a hundred indexes. GetWeightFileName picks the newest file that matches that name,
 * and when writing it switches to a "(1)" copy if that file cannot be opened.
 * AddWeightsDataTableEntry adds a row to the table, appends the same row to the batch file and
 * adds a readable line to an optional report file; the three Fill methods parse a batch file back
 * into rows using the writer's number and date formats. File writes and reads of one handler
 * instance are serialized on weightFileLock, while NewBatchIndex shares one static counter across
 * all instances.
 */
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Text;
using System.Diagnostics; // For Stopwatch
using System.Linq;

namespace SharkNet2cs
{
    public class WeightFileHandler
    {

        // Table access objects
        object weightFileLock = new Object();

        public WeightFileHandler()
        {

        }
        /// <summary>
        /// Returns true when the directory exists afterwards, whether it was already there or was
        /// just made. Any exception, such as one from a null or invalid path, is logged and gives
        /// false.
        /// </summary>
        private bool CheckAndCreateDirectory(string path) 
        {
            bool success = false;
            try
            {
                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }
                 success = true;
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
            }
            return success;
        }

        /// <summary>
        /// Integer division groups batches by hundreds: batch 230157 gives 230157 / 100 * 100 =
        /// 230100. A backslash is prepended to the subfolder here, so a trailing backslash on
        /// _weightFilePath yields a doubled separator.
        /// </summary>
        public string GetFullBatchfileName(string _weightFilePath, int _batchID)
        {
            // Ex.: D:\\SharkNET2\\BATCHES230100\\WEIGHTS_230101.csv
            string batchsubdir = @"\BATCHES" + ((_batchID / 100) * 100).ToString("D6");
            return _weightFilePath + batchsubdir + "\\WEIGHTS_" + _batchID.ToString("D6") + ".csv";
        }

        /// <summary>
        /// Guards lastBatchIndex, which is static, so every handler instance in the process draws
        /// from one counter.
        /// </summary>
        static readonly object batchIndexLock = new object();
        /// <summary>
        /// Highest index seen or handed out so far in this process. It starts at 0, so with no
        /// batch files the first index returned is 1.
        /// </summary>
        static int lastBatchIndex;

        /// <summary>
        /// The next batch index of all units: above every batch file under _weightFilePath and every index given
        /// out before, so two units never share a batch file.
        /// </summary>
        public static int NewBatchIndex(string _weightFilePath)
        {
            lock (batchIndexLock)
            {
                if (Directory.Exists(_weightFilePath))
                {
                    // Searches all subfolders, so files in every BATCHES folder count, including
                    // "(1)" copies.
                    foreach (string file in Directory.GetFiles(_weightFilePath, "WEIGHTS_*.csv", SearchOption.AllDirectories))
                    {
                        int index;
                        string name = Path.GetFileNameWithoutExtension(file);
                        // The six characters after the eight-character WEIGHTS_ prefix are the
                        // index, so WEIGHTS_230157(1) yields 230157. Names that are too short or
                        // not numeric there are skipped.
                        if (name.Length >= 14 && int.TryParse(name.Substring(8, 6), out index) && index > lastBatchIndex)
                            lastBatchIndex = index;
                    }
                }
                // Incrementing the stored maximum also reserves the returned index, so a second
                // call made before any file exists still gets a higher value.
                return ++lastBatchIndex;
            }
        }

        /// <summary>
        /// File.Open with FileMode.Open requests read-write, unshared access. It therefore fails
        /// when the file is missing or held open by another process, and any failure gives false.
        /// </summary>
        private bool CanOpenFile(string file)
        {
            try
            {
                using (File.Open(file, FileMode.Open)) { }
            }
            catch
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Returns the newest existing file for the batch by last write time among names starting
        /// with WEIGHTS_&lt;index&gt;, so a "(1)" copy written later wins over the base file. With
        /// CreateNewFileName set and that newest file not openable, it returns the newest name with
        /// "(1)" inserted before the extension; WEIGHTS_230157(1).csv would become
        /// WEIGHTS_230157(1)(1).csv. With no match, or on any exception, the plain name from
        /// GetFullBatchfileName comes back.
        /// </summary>
        public string GetWeightFileName(string _weightFilePath, int _batchID, bool CreateNewFileName = false)
        {
            string retvalue = GetFullBatchfileName(_weightFilePath, _batchID);
            try
            {
                string path = System.IO.Path.GetDirectoryName(retvalue);
                string filenameonly = System.IO.Path.GetFileNameWithoutExtension(retvalue);
                string extension = System.IO.Path.GetExtension(retvalue);
                string search = filenameonly + "*.*";
                // Creates the batch folder so GetFiles has a folder to search for a new batch. The
                // result is ignored here; if creation fails, GetFiles throws and the catch returns
                // the plain name.
                CheckAndCreateDirectory(path);
                System.IO.DirectoryInfo d = new System.IO.DirectoryInfo(path);
                var Files = d.GetFiles(search).OrderByDescending(x => x.LastWriteTime).ToArray();
                if (Files.Count() > 0)
                {
                    string[] filenames = Files.Select(x => x.FullName).ToArray();

                    // The non-short-circuit & evaluates both operands, so the open test runs even
                    // when CreateNewFileName is false; the readers then simply get the newest
                    // file.
                    if ((!CanOpenFile(filenames[0])) & CreateNewFileName)
                    {
                        string newfilenameonly = System.IO.Path.GetFileNameWithoutExtension(filenames[0]);
                        string newextension = System.IO.Path.GetExtension(filenames[0]);
                        return path + "\\" + newfilenameonly + "(1)" + newextension;
                    }
                    else 
                        return filenames[0];
                }
                else
                {
                    return retvalue;
                }
            }
            catch 
            { 
                return retvalue;
            }
        }

        /// <summary>
        /// Adds the entry to the table first, then writes it to the batch file and, if the report
        /// directory exists, to the report file. Returns false with the exception logged on any
        /// failure, also when the batch directory cannot be made; the table row stays added even
        /// then. FileName receives the batch file name actually used.
        /// </summary>
        public bool AddWeightsDataTableEntry(CWDataSet.ProductWeightsDataTable _weightTable, WeightEntry _newWeight, string _weightFilePath, string _reportFilePath, ref string FileName)
        {
            bool retvalue;
            try
            {
                DataRow dr = _weightTable.NewRow();
                // Uses the row count before adding, so CountID numbers rows from 0 in table order.
                dr["CountID"] = _weightTable.Rows.Count;
                dr["BatchIndex"] = _newWeight.BatchIndex;
                dr["DateTime"] = _newWeight.dateTime;
                dr["NumberProduct"] = _newWeight.NumberProduct;

                dr["WeightProduct"] = _newWeight.WeightProduct;
                dr["GradeProduct"] = _newWeight.GradeProduct;
                dr["WeightPass"] = _newWeight.WeightPass;
                dr["WeightTU2"] = _newWeight.WeightTU2;
                dr["WeightTU1"] = _newWeight.WeightTU1;
                dr["WeightTO1"] = _newWeight.WeightTO1;
                dr["WeightTO2"] = _newWeight.WeightTO2;
                dr["WeightAvg"] = _newWeight.WeightAvg;
                dr["CountPass"] = _newWeight.CountPass;
                dr["CountUnder"] = _newWeight.CountUnder;
                dr["CountOver"] = _newWeight.CountOver;
                dr["CountMetal"] = _newWeight.CountMetal;
                dr["CountTotal"] = _newWeight.CountTotal;
                dr["CountInvalid"] = _newWeight.CountInvalid;
                dr["WeightTare"] = _newWeight.WeightTare;
                _weightTable.Rows.Add(dr);

                // Save to file
                string fileName = GetWeightFileName(_weightFilePath, _newWeight.BatchIndex, true);
                // With CreateNewFileName true, a newest file that cannot be opened diverts this
                // row to a "(1)" file.
                FileName = fileName;
                // GetWeightFileName already tried to create this folder but swallows failures.
                // Checking again turns a failure into this method's return value.
                bool directoryMade = CheckAndCreateDirectory(System.IO.Path.GetDirectoryName(fileName));
                if (directoryMade)
                {
                    bool FileExist = File.Exists(@fileName);
                    // An existing file is appended to, also when the table holds only this row
                    // (after a restart or a cleared table).
                    bool appendToExistingFile = FileExist;
                    // Held for the whole write, so this instance's readers never see a
                    // half-written line.
                    lock (weightFileLock)
                    {
                        // Appends to an existing file and creates one otherwise, writing in the
                        // platform's default encoding.
                        using (StreamWriter sw = new StreamWriter(@fileName, appendToExistingFile, System.Text.Encoding.Default))
                        {
                            int ColumnsOfTable = _weightTable.Columns.Count;
                            char csvseperator = ';';

                            // The header is written for a new file, in the table's column order, which
                            // is also the field order of every data row.
                            if (!FileExist || !appendToExistingFile)
                            {
                                // Writes each column's text, which for a plain column is its name,
                                // separated by ';' with no separator after the last.
                                for (int i = 0; i < ColumnsOfTable; i++)
                                {
                                    sw.Write(_weightTable.Columns[i]);
                                    if (i < ColumnsOfTable - 1)
                                    {
                                        sw.Write(csvseperator);
                                    }

                                }
                                sw.Write(sw.NewLine);
                            }

                            for (int i = 0; i < ColumnsOfTable; i++)
                            {
                                // Doubles are written in the invariant culture so the decimal mark
                                // is always '.'. For example, 12.5 is written as "12.5" even under
                                // a German culture that would print "12,5", and the readers parse
                                // with the invariant culture.
                                if (dr[i] is double)
                                {
                                    sw.Write(double.Parse(dr[i].ToString()).ToString(CultureInfo.InvariantCulture));
                                }
                                else if (dr[i] is DateTime)
                                {
                                    // Dates use dd.MM.yyyy HH:mm:ss, which is the first format the
                                    // readers try.
                                    sw.Write(Convert.ToDateTime(dr[i].ToString()).ToString("dd.MM.yyyy HH:mm:ss"));
                                }
                                else
                                {
                                    // Integers and any other values use their default ToString.
                                    sw.Write(dr[i].ToString());
                                }
                                if (i < ColumnsOfTable - 1)
                                {
                                    sw.Write(csvseperator);
                                }
                            }
                            sw.Write(sw.NewLine);
                        }
                    }
                }

                // Print weight for batch summary per day
                if (_reportFilePath != "" && _reportFilePath != "." && Directory.Exists(_reportFilePath))
                {
                    // One report file per batch index, placed directly in the report directory
                    // without a hundreds subfolder and always opened for append.
                    string fileNameReport = _reportFilePath + "\\BATCH_WEIGHTS_" + _newWeight.BatchIndex.ToString("D6") + ".csv";
                    bool FileExistReport = File.Exists(@fileNameReport);
                    using (StreamWriter sw = new StreamWriter(@fileNameReport, true, System.Text.Encoding.Default))
                    {
                        char csvseperator = ';';

                        // The header from the resources is written only when the file is new.
                        if (!FileExistReport)
                        {
                            sw.Write(Properties.Resources.CSVWeightsColumnNames);
                            sw.Write(sw.NewLine);
                        }
                        // Unlike the batch file, the date and the N1 weights here use the current
                        // culture and a " g" suffix, so these lines are not read by the Fill
                        // methods. Under an English culture, 1234.56 becomes "1,234.6 g".
                        sw.Write(_newWeight.dateTime.ToString());
                        sw.Write(csvseperator);
                        sw.Write(_newWeight.BatchIndex.ToString());
                        sw.Write(csvseperator);
                        sw.Write(_newWeight.NumberProduct.ToString());
                        sw.Write(csvseperator);
                        sw.Write(_newWeight.WeightPass.ToString("N1") + " g");
                        sw.Write(csvseperator);
                        sw.Write(_newWeight.WeightProduct.ToString("N1") + " g");
                        sw.Write(csvseperator);

                        // Any grade other than Under, Okay, Over or Invalid is printed as METAL.
                        switch (_newWeight.GradeProduct)
                        {
                            case (int)ClassifyResult.Under:
                                sw.Write("UNDER");
                                break;
                            case (int)ClassifyResult.Okay:
                                sw.Write("PASS");
                                break;
                            case (int)ClassifyResult.Over:
                                sw.Write("OVER");
                                break;
                            case (int)ClassifyResult.Invalid:
                                sw.Write("INVALID");
                                break;
                            default:
                                sw.Write("METAL");
                                break;
                        }
                        sw.Write(sw.NewLine);
                    }
                }

                // The result reflects only the batch-file directory, so a report line may have
                // been written even when this is false.
                retvalue = directoryMade;
            }
            catch (Exception ex)
            {
                // Exceptions from the table, the batch file or the report file all end here;
                // anything already written stays in the files.
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                retvalue = false;
            }

            return retvalue;
        }

        /// <summary>
        /// Parses the string with an English and a German culture; the non-short-circuit &amp; runs
        /// both parses. When both succeed with different values, the smaller one is returned in the
        /// current culture's "N" format: "1,5" reads as 15 and as 1.5, so 1.5 is taken. When both
        /// readings agree or either fails, the input comes back unchanged.
        /// </summary>
        private string SwapDecSeperator(string str)
        {
            try
            {
                // en-EN and de-DE
                if (double.TryParse(str, NumberStyles.Number, CultureInfo.CreateSpecificCulture("en-EN"), out double tmp1) &
                    double.TryParse(str, NumberStyles.Number, CultureInfo.CreateSpecificCulture("de-DE"), out double tmp2))
                {
                    if (tmp1 > tmp2)
                        return tmp2.ToString("N");
                    else if (tmp1 < tmp2)
                        return tmp1.ToString("N");
                }
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
                // Errors, for example from creating a culture, are logged and then passed on to
                // the caller.
                throw;
            } 
            return str;
        }

        /// <summary>
        /// Loads a whole batch file into the table and returns true once the header matches and
        /// every line has been parsed. With no file it returns false and leaves the table
        /// untouched. A column-count mismatch is logged and gives false. A line that fails to parse
        /// ends the load through the catch with false, keeping the rows added before it.
        /// bClearTable empties the table only after the file is found.
        /// </summary>
        public bool FillWeightsDataTableByBatchIndex(int _batchID, CWDataSet.ProductWeightsDataTable _weightTable, string _weightFilePath, bool bClearTable)
        {
            Stopwatch stopWatch = new Stopwatch();
            stopWatch.Restart();  // Starte die Zeitmessung

            bool retvalue = false;
            try
            {
                // Without CreateNewFileName, this reads the newest matching file, which may be a
                // "(1)" copy.
                string fileName = GetWeightFileName(_weightFilePath, _batchID);
                if (File.Exists(fileName))
                {
                    if (bClearTable)
                    {
                        _weightTable.Clear();
                    }
                    lock (weightFileLock)
                    {
                        using (StreamReader sr = new StreamReader(@fileName))
                        {
                            //Reading the first line in the .CSV file   
                            string currentline;
                            string nextline;
                            // The first line is treated as a header when it starts with a
                            // non-digit. In a file without a header, the first data line stays in
                            // nextline and is handled in the first loop pass.
                            currentline = sr.ReadLine();
                            nextline = currentline;
                            bool bContinue = true;
                            if (currentline != null)
                            {
                                // Field count of the first line; for a header it must equal the
                                // table's column count.
                                int columnCount = currentline.Count(x => x.Equals(';')) + 1;
                                bool containStatisticColumn = false;
                                // Workaround for WMD or older data!
                                if (columnCount == (_weightTable.Columns.Count - 1) && columnCount > 12)
                                {
                                    // A first line with exactly one field fewer than the table,
                                    // and more than 12 fields, is taken as the older layout.
                                    // columnCount is raised to match, and every line gets ";0"
                                    // appended below so the missing value defaults to 0.
                                    containStatisticColumn = true;
                                    columnCount++;
                                }
                                // An empty first line throws here; the catch logs it and the
                                // method returns false.
                                if (!Char.IsDigit(nextline[0]))
                                {
                                    nextline = string.Empty;
                                    bContinue = false;
                                }
                                // A header with any other field count loads nothing and is logged
                                // below.
                                if (columnCount == _weightTable.Columns.Count)
                                {
                                    // The non-short-circuit | keeps the loop going for a first
                                    // data line even when the file holds only that line. After the
                                    // first pass bContinue is false, so the loop runs until the
                                    // stream ends.
                                    while ((!sr.EndOfStream) | bContinue)
                                    {
                                        bContinue = false;
                                        // nextline is non-empty only for a first data line carried
                                        // over from the header check; otherwise the next line is
                                        // read here.
                                        if (nextline == string.Empty)
                                        {
                                            nextline = sr.ReadLine();
                                        }
                                        if (nextline != null)
                                        {
                                            if (containStatisticColumn)
                                            {
                                                nextline += ";0";
                                            }

                                            //Spit the rows with the ";" or any other characters
                                            nextline = nextline.Replace(',', '.');
                                            DataRow row = _weightTable.NewRow();
                                            string dateField = string.Empty;
                                            int start = 0;
                                            int end = 0;
                                            // Fields are cut at each ';', and the last field runs
                                            // to the end of the line. A line with too few fields
                                            // yields an empty or out-of-range field, which throws
                                            // and ends the load through the catch.
                                            for (int i = 0; i < columnCount; i++)
                                            {
                                                end = nextline.IndexOf(';', start);
                                                if (end < 0)
                                                {
                                                    end = nextline.Length;
                                                }
                                                string field = nextline.Substring(start, end - start);
                                                start = end + 1;
                                                // In the older layout, the appended "0" goes to the
                                                // column four from the end, and the field read there
                                                // goes to the last column. With 19 columns, field 18
                                                // fills column 15 and field 15 fills column 18.
                                                if ((i == columnCount - 1) & containStatisticColumn)
                                                {
                                                    row[columnCount - 4] = double.Parse(field, System.Globalization.NumberStyles.Number, CultureInfo.InvariantCulture).ToString(_weightTable.Locale);
                                                }
                                                else if ((i == columnCount - 4) & containStatisticColumn)
                                                {
                                                    row[columnCount - 1] = double.Parse(field, System.Globalization.NumberStyles.Number, CultureInfo.InvariantCulture).ToString(_weightTable.Locale);
                                                }
                                                else if (i != 2)
                                                {
                                                    // Every field except the date is parsed as a number
                                                    // in the invariant culture, after commas were turned
                                                    // into points, then stored as text formatted in the
                                                    // table's Locale for the table to convert to the
                                                    // column type. Whole numbers such as "5" stay "5",
                                                    // so integer columns accept them.
                                                    row[i] = double.Parse(field, System.Globalization.NumberStyles.Number, CultureInfo.InvariantCulture).ToString(_weightTable.Locale);
                                                }
                                                else
                                                {
                                                    // Column 2 holds the date, which is parsed after the
                                                    // loop.
                                                    dateField = field;
                                                }
                                            }

                                            // Tries the writer's dd.MM.yyyy format first, then
                                            // dd/MM/yyyy. A date in neither format is stored as
                                            // read, and the table's conversion decides whether it
                                            // is accepted.
                                            if (DateTime.TryParseExact(dateField, "dd.MM.yyyy HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime dt1))
                                            {
                                                row[2] = dt1.ToString(_weightTable.Locale);
                                            }
                                            else if (DateTime.TryParseExact(dateField, "dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime dt2))
                                            {
                                                row[2] = dt2.ToString(_weightTable.Locale);
                                            }
                                            else
                                            {
                                                row[2] = dateField;
                                            }
                                            _weightTable.Rows.Add(row);
                                        }
                                        // Cleared so the next pass reads a new line.
                                        nextline = string.Empty;
                                    }
                                    // True even when the file held only a header and no rows.
                                    retvalue = true;
                                }
                                else
                                {
                                    Global.LogExceptionToFile($"FillDataSetByBatchIndex(): Number of columns do not match!");
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
            }
            finally
            {
                stopWatch.Stop(); // Beende die Zeitmessung
                double elapsedSeconds = (double)stopWatch.ElapsedTicks / Stopwatch.Frequency;
                // Ticks divided by ticks per second gives total seconds, but Elapsed.Milliseconds
                // is only the millisecond component: 2.345 s prints as "2.345 / 345", not 2345.
                double elapsedMilliseconds = stopWatch.Elapsed.Milliseconds;
                Console.WriteLine("Measuretime: " + elapsedSeconds.ToString() + " / " + elapsedMilliseconds.ToString());
            }

            return retvalue;
        }
        /// <summary>
        /// Uses the same parsing as FillWeightsDataTableByBatchIndex but stops after 1000 loop
        /// passes. At most the first 1000 data lines are loaded, and it still returns true when the
        /// limit is reached.
        /// </summary>
        public bool FillWeightsDataTableByTopBatchIndex(int _batchID, CWDataSet.ProductWeightsDataTable _weightTable, string _weightFilePath, bool bClearTable)
        {
            Stopwatch stopWatch = new Stopwatch();
            stopWatch.Restart();  // Starte die Zeitmessung

            bool retvalue = false;
            try
            {
                string fileName = GetWeightFileName(_weightFilePath, _batchID);
                if (File.Exists(fileName))
                {
                    if (bClearTable)
                    {
                        _weightTable.Clear();
                    }
                    lock (weightFileLock)
                    {
                        using (StreamReader sr = new StreamReader(@fileName))
                        {
                            //Reading the first line in the .CSV file   
                            string currentline;
                            string nextline;
                            currentline = sr.ReadLine();
                            nextline = currentline;
                            bool bContinue = true;
                            if (currentline != null)
                            {
                                int columnCount = currentline.Count(x => x.Equals(';')) + 1;
                                bool containStatisticColumn = false;
                                // Workaround for WMD or older data!
                                if (columnCount == (_weightTable.Columns.Count - 1) && columnCount > 12)
                                {
                                    containStatisticColumn = true;
                                    columnCount++;
                                }
                                if (!Char.IsDigit(nextline[0]))
                                {
                                    nextline = string.Empty;
                                    bContinue = false;
                                }
                                if (columnCount == _weightTable.Columns.Count)
                                {
                                    // Counts loop passes, one per data line; the header line is
                                    // consumed before the loop and is not counted.
                                    int _tableRow = 0;
                                    while ((!sr.EndOfStream) | bContinue)
                                    {
                                        _tableRow++;
                                        bContinue = false;
                                        if (nextline == string.Empty)
                                        {
                                            nextline = sr.ReadLine();
                                        }
                                        if (nextline != null)
                                        {
                                            if (containStatisticColumn)
                                            {
                                                nextline += ";0";
                                            }

                                            //Spit the rows with the ";" or any other characters
                                            nextline = nextline.Replace(',', '.');
                                            DataRow row = _weightTable.NewRow();
                                            string dateField = string.Empty;
                                            int start = 0;
                                            int end = 0;
                                            for (int i = 0; i < columnCount; i++)
                                            {
                                                end = nextline.IndexOf(';', start);
                                                if (end < 0)
                                                {
                                                    end = nextline.Length;
                                                }
                                                string field = nextline.Substring(start, end - start);
                                                start = end + 1;
                                                if ((i == columnCount - 1) & containStatisticColumn)
                                                {
                                                    row[columnCount - 4] = double.Parse(field, System.Globalization.NumberStyles.Number, CultureInfo.InvariantCulture).ToString(_weightTable.Locale);
                                                }
                                                else if ((i == columnCount - 4) & containStatisticColumn)
                                                {
                                                    row[columnCount - 1] = double.Parse(field, System.Globalization.NumberStyles.Number, CultureInfo.InvariantCulture).ToString(_weightTable.Locale);
                                                }
                                                else if (i != 2)
                                                {
                                                    row[i] = double.Parse(field, System.Globalization.NumberStyles.Number, CultureInfo.InvariantCulture).ToString(_weightTable.Locale);
                                                }
                                                else
                                                {
                                                    dateField = field;
                                                }
                                            }

                                            if (DateTime.TryParseExact(dateField, "dd.MM.yyyy HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime dt1))
                                            {
                                                row[2] = dt1.ToString(_weightTable.Locale);
                                            }
                                            else if (DateTime.TryParseExact(dateField, "dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime dt2))
                                            {
                                                row[2] = dt2.ToString(_weightTable.Locale);
                                            }
                                            else
                                            {
                                                row[2] = dateField;
                                            }
                                            _weightTable.Rows.Add(row);
                                        }
                                        nextline = string.Empty;
                                        // Checked after the row is added, so the 1000th line is
                                        // still loaded.
                                        if (_tableRow >= 1000)
                                        {
                                            break;
                                        }
                                    }
                                    retvalue = true;
                                }
                                else
                                {
                                    Global.LogExceptionToFile($"FillDataSetByBatchIndex(): Number of columns do not match!");
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
            }
            finally
            {
                stopWatch.Stop(); // Beende die Zeitmessung
                double elapsedSeconds = (double)stopWatch.ElapsedTicks / Stopwatch.Frequency;
                double elapsedMilliseconds = stopWatch.Elapsed.Milliseconds;
                Console.WriteLine("Measuretime: " + elapsedSeconds.ToString() + " / " + elapsedMilliseconds.ToString());
            }

            return retvalue;
        }

        /// <summary>
        /// Variant of the batch loader that splits each line with string.Split and adds the row
        /// from the field array. Lines with fewer than Columns.Count - 1 fields are skipped without
        /// error rather than aborting the load. A line with more fields than columns makes Rows.Add
        /// throw, which ends the load through the catch.
        /// </summary>
        public bool FillWeightsDataTableByBatchIndexEx(int _batchID, CWDataSet.ProductWeightsDataTable _weightTable, string _weightFilePath, bool bClearTable)
        { 
            Stopwatch stopWatch = new Stopwatch();
            stopWatch.Restart();  // Starte die Zeitmessung
 
            bool retvalue = false;
            try
            {
                string fileName = GetWeightFileName(_weightFilePath, _batchID);
                if (File.Exists(fileName))
                {
                    if (bClearTable)
                    {
                        _weightTable.Clear();
                    }
                    lock (weightFileLock)
                    {
                        using (var sr = new StreamReader(@fileName))
                        {
                            //Reading the first line in the .CSV file   
                            string currentline;
                            string nextline;
                            currentline = sr.ReadLine();
                            nextline = currentline;
                            bool bContinue = true;
                            if (currentline != null)
                            {
                                // Split yields the same count as the ';' count plus one used by
                                // the other loaders.
                                string[] headerFields = currentline.Split(';');
                                bool containStatisticColumn = false;
                                // Workaround for WMD or older data!
                                if (headerFields.Length == (_weightTable.Columns.Count - 1) && headerFields.Length > 12)
                                {
                                    containStatisticColumn = true;
                                    // For the older layout, the missing column name is appended to
                                    // the header text so the count check below passes.
                                    currentline += ";CountInvalid";
                                    headerFields = currentline.Split(';');
                                }
                                if (!Char.IsDigit(nextline[0]))
                                {
                                    nextline = string.Empty;
                                    bContinue = false;
                                }
                                if (headerFields.Length == _weightTable.Columns.Count)
                                {
                                    while ((!sr.EndOfStream) | bContinue)
                                    {
                                        bContinue = false;
                                        if (nextline == string.Empty)
                                        {
                                            nextline = sr.ReadLine();
                                        }
                                        if (nextline != null)
                                        {
                                            if (containStatisticColumn)
                                            {
                                                nextline += ";0";
                                            }

                                            //Spit the rows with the ";" or any other characters
                                            nextline = nextline.Replace(',', '.');
                                            string[] field_sp = nextline.Split(';');
                                            // Outside the older layout, a line one field short is
                                            // still added, and the last column gets its default
                                            // value.
                                            if (field_sp.Length >= _weightTable.Columns.Count - 1)
                                            {
                                                if (containStatisticColumn)
                                                {
                                                    // Swaps the appended "0" with the field four from
                                                    // the end, matching the index mapping of the other
                                                    // loaders.
                                                    string tmp = field_sp[field_sp.Length - 1];
                                                    field_sp[field_sp.Length - 1] = field_sp[field_sp.Length - 4];
                                                    field_sp[field_sp.Length - 4] = tmp;
                                                }

                                                // A date in neither format is left as read.
                                                if (DateTime.TryParseExact(field_sp[2], "dd.MM.yyyy HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime dt1))
                                                {
                                                    field_sp[2] = dt1.ToString(_weightTable.Locale);
                                                }
                                                else if (DateTime.TryParseExact(field_sp[2], "dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime dt2))
                                                {
                                                    field_sp[2] = dt2.ToString(_weightTable.Locale);
                                                }
                                                // Every other field is parsed in the invariant
                                                // culture and re-formatted in the table's Locale; a
                                                // non-numeric field throws and stops the load.
                                                for (int i = 0; i < field_sp.Length; i++)
                                                {
                                                    if (i != 2)
                                                    {
                                                        field_sp[i] = double.Parse(field_sp[i], System.Globalization.NumberStyles.Number, CultureInfo.InvariantCulture).ToString(_weightTable.Locale);
                                                    }
                                                }
                                                // The string[] is passed as the object[] of values,
                                                // in column order.
                                                _weightTable.Rows.Add(field_sp);
                                            }
                                        }
                                        nextline = string.Empty;
                                    }
                                    retvalue = true;
                                }
                                else
                                {
                                    Global.LogExceptionToFile("FillDataSetByBatchIndex(): Number of columns do not match!");
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Global.LogExceptionToFile(Global.GetExceptionString(ex));
            }
            finally
            {
                stopWatch.Stop(); // Beende die Zeitmessung
                double elapsedSeconds = (double)stopWatch.ElapsedTicks / Stopwatch.Frequency;
                double elapsedMilliseconds = stopWatch.Elapsed.Milliseconds;
                Console.WriteLine("Measuretime: " + elapsedSeconds.ToString() + " / " + elapsedMilliseconds.ToString());
            }

            return retvalue;
        }
    }
}
