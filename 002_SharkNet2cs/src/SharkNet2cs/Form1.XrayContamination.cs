/*
 * Partial Form1 code that handles the check-weigher tabs, draws X-ray board contamination maps,
 * stores the automatic batching settings and edits the product tree. Selecting a row in listView7,
 * or resizing pictureBoxXray, redraws the live board map with UpdateContaminationDisplay. That
 * method also fills listView8 and sets xray_ratio_x, xray_ratio_y, mmPerPixelX and mmPerPixelY,
 * which pictureBoxXray_MouseMove later reads back to show millimetre tooltips. Selecting in
 * listView6 renders a separate report bitmap with UpdateContaminationAutoreport, writes it to
 * wide_xray_board.png in the temp folder, fills posTableWide and then loads that file into
 * pictureBox5. Every query goes through GetDataTable, which logs errors and returns null instead
 * of throwing, and bSelectBoardUpdateInProgress keeps the listView7 handler from redrawing while
 * another redraw is running.
 */
using SharkUnits;
using System;
using System.Windows.Forms;

namespace SharkNet2cs 
{
    public partial class Form1 : Form 
    {
        /// <summary>
        /// Switching to the batches or overview page detaches the weight grid's data source before
        /// refreshing the display. The overview page also clears the hold checkbox and moves
        /// lastBatchSelectTime 24 hours back. The weights page clears GridViewReloaded before it
        /// asks for a grid update.
        /// </summary>
        private void tabControlCW_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (tabControlCW.SelectedTab == tabPageBatches)
            {
                dataGridViewCW.DataSource = null;
                UpdateCWDisplay(false);
                UpdateBatchReport(richTextBoxBatch, cWDataSet, getSelectedUnitNr(), false);
            }
            else if (tabControlCW.SelectedTab == tabPageOverview)
            {
                dataGridViewCW.DataSource = null;
                UpdateCWDisplay(false);
                checkBoxDisplayHold.Checked = false;
                lastBatchSelectTime = DateTime.Now.AddHours(-24);
            }
            else if (tabControlCW.SelectedTab == tabPageWeights)
            {
                GridViewReloaded = false;
                UpdateCWDataGridView();
            }
        }

        private void button12_Click(object sender, EventArgs e)
	    {
            // The report text is rebuilt first so that the print handler prints the current unit's
            // batch and not stale text.
            UpdateBatchReport(richTextBoxBatch, cWDataSet, getSelectedUnitNr(), false);
	        buttonPrintBatch_Click(sender, e);
	    }

        /// <summary>
        /// Maps the selected unit type to a detector count: G160 gives 5, XPB gives 4, any other
        /// type numerically above G160 gives 1, and everything else gives 0. XPB is tested before
        /// the greater-than test, so it gets 4 even if its constant is larger than G160's. A result
        /// of 0 makes the per-detector drawing and query loops run zero times.
        /// </summary>
        public int getDetectorsByUnitType()
        {
            if (selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE)
                return 5;
            else if (selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_XPB_DATABASE)
                return 4;
            else if (selectedUnitType > UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE)
                return 1;
            else
                return 0;
        }

        private void UpdateXRAYDisplay()
        {
        }

        /// <summary>
        /// Redraws pictureBoxXray.Image in place for one board. It reads the newest configuration
        /// row and the board's Length, draws the board frame with one divider per detector, then
        /// queries each detector's result table to plot markers and add list rows. Any exception,
        /// including one thrown when the picture box has no image, is logged, and the drawing stops
        /// where it failed.
        /// </summary>
        private void UpdateContaminationDisplay(int SelectedBoardIndex)
        {
            try
            {
                int w, h;
                // An 8-pixel margin on every side; pictureBoxXray_MouseMove hard-codes the same 8
                // and 16, so change them together.
                int wborder = 8;
                int hborder = 8;

                // Inner drawing area, for example a 656 x 416 box gives w = 640 and h = 400.
                w = pictureBoxXray.Size.Width - 2 * wborder;
                h = pictureBoxXray.Size.Height - 2 * hborder;

                using System.Data.SqlClient.SqlConnection XrayConnection = new System.Data.SqlClient.SqlConnection(String.Format(Properties.Settings.Default.AnyCatalogConnectString, selectedXrayDB));
                // The using declaration disposes the connection when the method leaves, also on an
                // exception; the explicit Close further down only closes it earlier.
                XrayConnection.Open();

                //////////////////////////////////////////////////////////////////////////////////////
                // get the configuration parameters needed to calculate the contamination positions
                string configSql = "";
                // G160 units keep their settings in config2, and all other types read the row with
                // the highest ConfigID from XIA_Configuration. Both queries return the detector
                // width, scan lines and two scale values, which are later picked by column name
                // per type.
                if (selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE)
                    configSql = String.Format(@"SELECT TOP 1 [Configuration] ,[DetX] ,[Lines], [ScaleX], [ScaleY] FROM [{0}].[dbo].[config2]", selectedXrayDB);
                else // XIA WIDE Camera
                    configSql = String.Format(@"SELECT TOP 1 [ConfigID] ,[PixelsPerDetector] ,[ScanLines], [PixelSizeMM], [EncoderTicksPerLine] FROM [{0}].[dbo].[XIA_Configuration] order by [ConfigID] desc", selectedXrayDB);
                System.Data.SqlClient.SqlCommand configCmd = new System.Data.SqlClient.SqlCommand(configSql, XrayConnection);

                // GetDataTable returns null when the query fails; configTable.Rows is only read
                // after XrayLength has been found positive.
                System.Data.DataTable configTable = GetDataTable(configCmd);

                //////////////////////////////////////////////////////////////////////////////////////
                // get the data needed to show the grabbed board with all its contaminations

                string boardSql = String.Format(@"SELECT [BoardID] ,[Dat_] ,[Tim_] ,[Product], [Contam], [Length] FROM [{0}].[dbo].[board] WHERE [BoardID] = {1}", selectedXrayDB, SelectedBoardIndex.ToString());
                // The non-G160 query takes the board ID through @BoardID, while the G160 text has
                // the ID formatted inline, so there the parameter added below is not referenced.
                if (selectedUnitType != UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE) // XIA WIDE Camera
                    boardSql = String.Format(@"SELECT [BoardID] ,[DateTime] ,[Product], [Contam], [Length] FROM [{0}].[dbo].[XIA_Boards] WHERE [BoardID] = @BoardID", selectedXrayDB);
                System.Data.SqlClient.SqlCommand cmdBoard = new System.Data.SqlClient.SqlCommand(boardSql, XrayConnection);
                cmdBoard.Parameters.AddWithValue("@BoardID", SelectedBoardIndex);

                System.Data.DataTable boardTable = GetDataTable(cmdBoard);
                // Stays 0 when the board query returns null, which skips all plotting but still
                // draws the empty frame and dividers.
                int XrayLength = 0;

                if (boardTable != null)
                    XrayLength = System.Convert.ToInt32(boardTable.Rows[0]["Length"]);

                // Draws directly onto the image the picture box already holds; the Refresh at the
                // end makes the change visible.
                System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(pictureBoxXray.Image);
                System.Drawing.Pen BlackPen = new System.Drawing.Pen(System.Drawing.Color.Black);
                System.Drawing.Pen RedPen = new System.Drawing.Pen(System.Drawing.Color.Red);
                System.Drawing.Pen BluePen = new System.Drawing.Pen(System.Drawing.Color.Blue);

                int nr_of_detectors = getDetectorsByUnitType();

                g.Clear(System.Drawing.Color.White);
                g.FillRectangle(new System.Drawing.SolidBrush(System.Drawing.Color.LightGray), new System.Drawing.Rectangle(wborder, hborder, w, h));
                g.DrawRectangle(BlackPen, new System.Drawing.Rectangle(wborder, hborder, w, h));
                // Divider i is drawn at i*w/n + wborder; with w = 640 and 5 detectors that is x =
                // 136, 264, 392, 520 and 648, and the last one lies on the frame's right edge.
                for (int i = 1; i <= nr_of_detectors; i++)
                    g.DrawLine(BlackPen, (i * w / nr_of_detectors) + wborder, hborder, (i * w / nr_of_detectors) + wborder, h + hborder);

                // The list is emptied before plotting, and the mouse-move tooltip shows only while
                // this list has rows, so rows exist only when the ratios below were set in the
                // same call.
                listView8.Items.Clear();

                // Plotting needs a positive board length and at least one configuration row.
                if ((XrayLength > 0) && (configTable.Rows.Count > 0))
                {
                    // data needed to convert pixel coordinates to screen coordinates
                    int pixelsPerDetector = selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE ? System.Convert.ToInt32(configTable.Rows[0]["DetX"]) : System.Convert.ToInt32(configTable.Rows[0]["PixelsPerDetector"]);
                    int scanLines = selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE ? System.Convert.ToInt32(configTable.Rows[0]["Lines"]) : System.Convert.ToInt32(configTable.Rows[0]["ScanLines"]);
                    double scalex = selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE ? System.Convert.ToDouble(configTable.Rows[0]["ScaleX"]) : System.Convert.ToDouble(configTable.Rows[0]["PixelSizeMM"]);
                    double scaley = selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE ? System.Convert.ToDouble(configTable.Rows[0]["ScaleY"]) : System.Convert.ToDouble(configTable.Rows[0]["EncoderTicksPerLine"]);

                    // mmPerPixel based at 640 pix for whole x-ray width.
                    // This value is needed by the image save process to keep the appearance in score report unchanged
                    mmPerPixelX = scalex; // maybe not used ...
                    // The vertical millimetre factor always comes from the WideXrayScaleEncoder
                    // setting, whatever the unit type.
                    mmPerPixelY = Properties.Settings.Default.WideXrayScaleEncoder;

                    // Maps a combined pixel index across all detectors to screen x, for example
                    // 640 / (128 * 5) = 1.0. The y ratio combines with Encoder / scaley to give
                    // screen y of about Encoder * h / XrayLength, so the whole board length fills
                    // the height. For example, h = 400, scaley = 4 and XrayLength = 2000 give 0.8;
                    // an Encoder of 1000 becomes 250 and then pby = 200 + 8 = 208.
                    xray_ratio_x = System.Convert.ToDouble(w) / (pixelsPerDetector * nr_of_detectors); // (width of PictureBox) / (pixelsPerDetector * Nr. of Detectors)
                    xray_ratio_y = System.Convert.ToDouble(h) * scaley / XrayLength;

                    string[] itemlv;

                    // Each detector has its own table, named with the detector number appended
                    // (result1, result2, …), and at most 1000 hits are read from each.
                    for (int i = 1; i <= nr_of_detectors; i++)
                    {
                        string cmdGet = "";
                        if (selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE)
                            cmdGet = String.Format(@"SELECT TOP 1000 [ResNo] ,[BoardID] ,[Frame] ,[Siz_] ,[Encoder] ,[Pixel] FROM [{0}].[dbo].[result{1}] WHERE ([BoardID] = {2})", selectedXrayDB, i.ToString(), SelectedBoardIndex);
                        else // XIA WIDE Camera
                            cmdGet = String.Format(@"SELECT TOP 1000 [ResultID] ,[BoardID] ,[Frame] ,[ContamSize] ,[Encoder] ,[Pixel] FROM [{0}].[dbo].[XIA_WideResults{1}] WHERE ([BoardID] = {2})", selectedXrayDB, i.ToString(), SelectedBoardIndex);
                        System.Data.SqlClient.SqlCommand cmdContam = new System.Data.SqlClient.SqlCommand(cmdGet, XrayConnection);

                        System.Data.DataTable resultTable = GetDataTable(cmdContam);

                        foreach (System.Data.DataRow resultRow in resultTable.Rows)
                        {
                            itemlv = new string[5] { "", "", "", "", "" };

                            // Board ID
                            itemlv[0] = resultRow["BoardID"].ToString();

                            // Pixel
                            int PixelValue = System.Convert.ToInt32(resultRow["Pixel"]) + ((i - 1) * pixelsPerDetector); // Added shift of pixel by detector buffer index
                            itemlv[1] = PixelValue.ToString();

                            // Encoder
                            int EncoderValue = System.Convert.ToInt32(System.Convert.ToDouble(resultRow["Encoder"]) / scaley);
                            itemlv[2] = EncoderValue.ToString();

                            // convert to mm
                            int mm_x = System.Convert.ToInt32(PixelValue * mmPerPixelX);
                            itemlv[3] = mm_x.ToString();
                            int mm_y = System.Convert.ToInt32(EncoderValue * mmPerPixelY);
                            itemlv[4] = mm_y.ToString();

                            // now the points into the picture box coordinates
                            int pbx = System.Convert.ToInt32(PixelValue * xray_ratio_x) + wborder;
                            int pby = System.Convert.ToInt32(EncoderValue * xray_ratio_y) + hborder;

                            // Markers whose centre falls outside the picture box are not drawn,
                            // but their list row is still added after this block.
                            if (pbx >= 0 && pbx < pictureBoxXray.Size.Width && pby >= 0 && pby < pictureBoxXray.Size.Height)
                            {
                                // read the contamination size
                                int size = selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE ? System.Convert.ToInt32(resultRow["Siz_"]) : System.Convert.ToInt32(resultRow["ContamSize"]);

                                // Hits below size 1000 are a 5 x 5 box. Larger hits get a width
                                // from the unshifted in-detector Pixel and a height of scanLines
                                // scaled to the screen.
                                int max_size_x = (size < 1000) ? 5 : System.Convert.ToInt32(System.Convert.ToInt32(resultRow["Pixel"]) * xray_ratio_x);
                                int max_size_y = (size < 1000) ? 5 : System.Convert.ToInt32(scanLines * xray_ratio_y);

                                // stretch 'invisible' contaminations along y beyond the end of the board
                                if (max_size_y > hborder && (pby + (max_size_y / 2)) > (h + hborder))
                                    max_size_y = (h + hborder - pby) * 2;

                                // draw it in scaled colour
                                System.Drawing.Pen cPen = size < 1000 ? BluePen : RedPen;
                                g.DrawRectangle(cPen, new System.Drawing.Rectangle(pbx - (max_size_x / 2), pby - (max_size_y / 2), max_size_x, max_size_y));
                            }

                            // add value to ListView
                            listView8.Items.Add(new System.Windows.Forms.ListViewItem(itemlv));
                        }
                    }
                }
                XrayConnection.Close();
                // The graphics object is flushed and disposed before Refresh so the picture box
                // repaints the finished image.
                g.Flush();
                g.Dispose();

                pictureBoxXray.Refresh(); // for repainting
            }
            catch (Exception ex)
            {
                // The method name is added to the log line; after a failure the picture can be
                // left half drawn.
                LogMessageToFile("UpdateContaminationDisplay() : " + ex.Message);
            }

        }


        /// <summary>
        /// Renders one board into a new 1648 x 928 bitmap for the report and saves it as
        /// wide_xray_board.png in the temp folder. The axes are turned compared with the live map:
        /// board length runs across the image and the detectors run down it. Each plotted hit is
        /// also appended to posTable. The method returns the board's timestamp, or DateTime.Now
        /// when no board row was read, and it returns new DateTime(0) after any exception; its
        /// caller takes that value as a failed render. With showContaminations false the hit
        /// queries still run, but no markers or posTable rows are produced.
        /// </summary>
        private DateTime UpdateContaminationAutoreport(int SelectedBoardIndex, SharkNetIIDataSet.XrayWidePositionsDataTable posTable, bool showContaminations)
        {
            try
            {
                DateTime dateTime = System.DateTime.Now; // default value in case we can not read the board date time from database

                int wborder = 64;                        // width  of frame around report board image
                int hborder = 64;                        // height of frame around report board image

                const int reportBoardWidth = 1520;       // width  of report board image - overall X-length of board
                const int reportBoardHeight = 800;       // height of report board image - overall printable Y-width of board

                using System.Drawing.Image image_to_save = new System.Drawing.Bitmap(reportBoardWidth + (2 * wborder), reportBoardHeight + (2 * hborder)); // please note that the resulting boards in the report are each 1520 x 800 pixels

                // The inner area is exactly 1520 x 800, the board area described by the constants
                // above.
                int wInner = image_to_save.Size.Width - 2 * wborder;
                int hInner = image_to_save.Size.Height - 2 * hborder;

                using System.Data.SqlClient.SqlConnection XrayConnection = new System.Data.SqlClient.SqlConnection(String.Format(Properties.Settings.Default.AnyCatalogConnectString, selectedXrayDB));
                XrayConnection.Open();

                //////////////////////////////////////////////////////////////////////////////////////
                // get the configuration parameters needed to calculate the contamination positions
                string configSql = "";
                if (selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE)
                    configSql = String.Format(@"SELECT TOP 1 [Configuration] ,[DetX] ,[Lines], [ScaleX], [ScaleY] FROM [{0}].[dbo].[config2]", selectedXrayDB);
                else // XIA WIDE Camera
                    configSql = String.Format(@"SELECT TOP 1 [ConfigID] ,[PixelsPerDetector] ,[ScanLines], [PixelSizeMM], [EncoderTicksPerLine] FROM [{0}].[dbo].[XIA_Configuration] order by [ConfigID] desc", selectedXrayDB);
                System.Data.SqlClient.SqlCommand configCmd = new System.Data.SqlClient.SqlCommand(configSql, XrayConnection);

                System.Data.DataTable configTable = GetDataTable(configCmd);

                //////////////////////////////////////////////////////////////////////////////////////
                // get the data needed to show the grabbed board with all its contaminations

                string boardSql = "";
                if (selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE)
                    boardSql = String.Format(@"SELECT [BoardID] ,[Dat_] ,[Tim_] ,[Product], [Contam], [Length] FROM [{0}].[dbo].[board] WHERE [BoardID] = {1}", selectedXrayDB, SelectedBoardIndex.ToString());
                else // XIA WIDE Camera
                    boardSql = String.Format(@"SELECT [BoardID] ,[DateTime] ,[Product], [Contam], [Length] FROM [{0}].[dbo].[XIA_Boards] WHERE [BoardID] = {1}", selectedXrayDB, SelectedBoardIndex.ToString());

                System.Data.SqlClient.SqlCommand cmdBoard = new System.Data.SqlClient.SqlCommand(boardSql, XrayConnection);

                System.Data.DataTable boardTable = GetDataTable(cmdBoard);

                // XrayLength stays 0 when the board row is missing, which later skips the axes and
                // all hits but still saves a blank framed image.
                int XrayLength = boardTable != null && boardTable.Rows.Count > 0 ? System.Convert.ToInt32(boardTable.Rows[0]["Length"]) : 0;

                if (boardTable != null && boardTable.Rows.Count > 0)
                {
                    // G160 stores date and time in separate columns. They are joined with a space
                    // and parsed first in the month-first en-US format, then in the day-first
                    // en-GB format. If both parses fail, TryParse leaves dateTime at
                    // DateTime.MinValue, which equals new DateTime(0), the value
                    // listView6_SelectedIndexChanged treats as a failed render.
                    if (selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE)
                    {
                        System.Globalization.CultureInfo provider = System.Globalization.CultureInfo.CreateSpecificCulture("en-US");
                        if (!DateTime.TryParse(boardTable.Rows[0]["Dat_"] + " " + boardTable.Rows[0]["Tim_"], provider, System.Globalization.DateTimeStyles.None, out dateTime))
                        {
                            provider = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
                            DateTime.TryParse(boardTable.Rows[0]["Dat_"] + " " + boardTable.Rows[0]["Tim_"], provider, System.Globalization.DateTimeStyles.None, out dateTime);
                        }
                    }
                    else
                    {
                        // XIA boards keep one DateTime column, converted directly.
                        dateTime = System.Convert.ToDateTime(boardTable.Rows[0]["DateTime"]);
                    }
                }

                System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(image_to_save);
                System.Drawing.Pen BlackPen = new System.Drawing.Pen(System.Drawing.Color.Black);
                // The markers use 4-pixel pens so they stay visible at report size.
                System.Drawing.Pen RedPen = new System.Drawing.Pen(System.Drawing.Color.Red, 4);
                System.Drawing.Pen BluePen = new System.Drawing.Pen(System.Drawing.Color.Blue, 4);

                // Three sizes: 14 pt for axis numbers, 12 pt for the hit size, and 10 pt for the
                // millimetre labels next to each marker.
                System.Drawing.Font fontDetailed = new System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 14, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point);
                System.Drawing.Font fontCont = new System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 12, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point);
                System.Drawing.Font fontMin = new System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 10, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point);

                g.Clear(System.Drawing.Color.White);
                g.FillRectangle(new System.Drawing.SolidBrush(System.Drawing.Color.WhiteSmoke), new System.Drawing.Rectangle(wborder, hborder, wInner, hInner));
                g.DrawRectangle(BlackPen, new System.Drawing.Rectangle(wborder, hborder, wInner, hInner));

                if ((XrayLength > 0) && (configTable.Rows.Count > 0))
                {
                    int detectorsPerUnit = getDetectorsByUnitType();

                    // The distance between detector tanks in millimetres; it places the horizontal
                    // border lines below.
                    int tankDistance = System.Convert.ToInt32(Properties.Settings.Default.WideXrayTankDistance);

                    // data needed to convert pixel coordinates to screen coordinates
                    int pixelsPerDetector = selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE ? System.Convert.ToInt32(configTable.Rows[0]["DetX"]) : System.Convert.ToInt32(configTable.Rows[0]["PixelsPerDetector"]);

                    int boardLength = System.Convert.ToInt32(Properties.Settings.Default.WideXrayBoardLength);

                    double scalex = selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE ? System.Convert.ToDouble(configTable.Rows[0]["ScaleX"]) : System.Convert.ToDouble(configTable.Rows[0]["PixelSizeMM"]);
                    double scaley = selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE ? System.Convert.ToDouble(configTable.Rows[0]["ScaleY"]) : System.Convert.ToDouble(configTable.Rows[0]["EncoderTicksPerLine"]);

                    // initialize some coordinate converter objects for ease of use
                    // getting the border lengths, positioning the tank borders
                    WideXrayPosConverter tankConv_ul = new WideXrayPosConverter(scalex, pixelsPerDetector, detectorsPerUnit);

                    tankConv_ul.SetScreenAxisX(wInner, wborder, boardLength, true);
                    tankConv_ul.SetScreenAxisY(hInner, hborder, Properties.Settings.Default.WideXrayBoardWidth, false);

                    // mmPerPixel based at 640 pix for whole x-ray width.
                    // This value is needed by the image save process to keep the appearance in score report unchanged
                    mmPerPixelX = scalex; // maybe not used ...
                    mmPerPixelY = Properties.Settings.Default.WideXrayScaleEncoder;
                    // These ratios belong to the report image and are not used for drawing here; the
                    // drawing uses tankConv_ul. The live map's fields of the same name stay as they are.
                    double xray_ratio_y = System.Convert.ToDouble(hInner) / (pixelsPerDetector * detectorsPerUnit);
                    double xray_ratio_x = System.Convert.ToDouble(wInner) * scaley / XrayLength;

                    System.Drawing.Brush blackBrush = new System.Drawing.SolidBrush(System.Drawing.Color.Black);

                    // X axis numbers
                    for (int mm_x = 0; mm_x <= boardLength; mm_x += 1000)
                    {
                        int xPos = tankConv_ul.MMtoPixelX(mm_x);
                        int yPos = hborder / 2;
                        g.DrawString(mm_x.ToString(), fontDetailed, blackBrush, new System.Drawing.PointF(xPos, yPos));
                    }

                    // Y axis numbers and border line ticks
                    for (int i = 1; i <= detectorsPerUnit; i++)
                    {
                        // Each detector border sits at i * tankDistance minus WideXrayBoardOffset,
                        // and the last one is forced to the board width so the final line marks
                        // the board edge. For example, tankDistance 300, offset 50 and 3 detectors
                        // give lines at 250, 550 and then the board width.
                        int mm_filament = i * tankDistance - System.Convert.ToInt32(Properties.Settings.Default.WideXrayBoardOffset);

                        if (i == detectorsPerUnit)
                            mm_filament = Properties.Settings.Default.WideXrayBoardWidth;

                        int yPos = tankConv_ul.MMtoPixelY(mm_filament);

                        // Labels go 8 pixels right of the frame and 10 pixels up, which centres
                        // the text roughly on its line.
                        g.DrawString(mm_filament.ToString(), fontDetailed, blackBrush, new System.Drawing.PointF(wInner + wborder + 8, yPos - 10));
                        g.DrawLine(BlackPen, wborder, yPos, wInner + wborder, yPos);
                    }

                    // axis labels x,y

                    g.DrawString("Y", fontDetailed, blackBrush, new System.Drawing.PointF(wInner / 2, hborder / 2));
                    g.DrawString("X", fontDetailed, blackBrush, new System.Drawing.PointF(wInner + wborder + 8, hborder + (hInner / 2)));




                    // fill in the contaminations

                    System.Collections.Generic.List<System.Drawing.Point> usedLocations = new System.Collections.Generic.List<System.Drawing.Point>();

                    for (int i = 1; i <= detectorsPerUnit; i++)
                    {
                        string cmdGet = "";
                        // Only hits larger than WideXraySizeTol are read, and only up to 5 % past
                        // the board length in integer arithmetic, for example XrayLength 2000
                        // allows Encoder values up to 2100.
                        if (selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE)
                            cmdGet = String.Format(@"SELECT TOP 1000 [ResNo] ,[BoardID] ,[Frame] ,[Siz_] ,[Encoder] ,[Pixel], [ImagePath], [ImageName] FROM [{0}].[dbo].[result{1}] WHERE ([BoardID] = {2}) AND ([Siz_] > {3}) AND ([Encoder] <= {4})", selectedXrayDB, i.ToString(), SelectedBoardIndex, Properties.Settings.Default.WideXraySizeTol, XrayLength * 21 / 20);
                        else // XIA WIDE Camera
                            cmdGet = String.Format(@"SELECT TOP 1000 [ResultID] ,[BoardID] ,[Frame] ,[ContamSize] ,[Encoder] ,[Pixel], [ImagePath], [ImageName] FROM [{0}].[dbo].[XIA_WideResults{1}] WHERE ([BoardID] = {2}) AND ([ContamSize] > {3}) AND ([Encoder] <= {4})", selectedXrayDB, i.ToString(), SelectedBoardIndex, Properties.Settings.Default.WideXraySizeTol, XrayLength * 21 / 20);
                        System.Data.SqlClient.SqlCommand cmdContam = new System.Data.SqlClient.SqlCommand(cmdGet, XrayConnection);

                        System.Data.DataTable resultTable = GetDataTable(cmdContam);

                        if (showContaminations)
                            if (resultTable != null)
                                foreach (System.Data.DataRow resultRow in resultTable.Rows)
                                {
                                    // x-axis is inverted between measurement and new presentation - the extreme position in mm is added now
                                    int boardY = System.Convert.ToInt32(resultRow["Encoder"]);

                                    // Hits in that 5 % tail are moved onto the board end so they
                                    // are drawn at the last position.
                                    if (boardY > XrayLength)
                                        boardY = XrayLength;

                                    // Converts the in-detector pixel and encoder to mm, with
                                    // detector i selecting the offset.
                                    System.Drawing.Point mmPoint = tankConv_ul.PixelToMM(new System.Drawing.Point(System.Convert.ToInt32(resultRow["Pixel"]), boardY), i);
                                    int mmX = mmPoint.X;
                                    int mmY = mmPoint.Y;

                                    // The millimetres along the board (mmY) go to screen x and the
                                    // millimetres across the detectors (mmX) go to screen y.
                                    int pixXx = tankConv_ul.MMtoPixelX(mmY); // here x and y exchange their roles it seems ...
                                    int pixYy = tankConv_ul.MMtoPixelY(mmX);

                                    // add to position table
                                    System.Data.DataRow newRow = posTable.NewRow();
                                    // Each hit adds one row with its millimetre position, its
                                    // image position and the source image path and name; rows are
                                    // added even when the marker falls outside the image, and the
                                    // caller clears the table beforehand.
                                    newRow["PositionXmm"] = mmX;
                                    newRow["PositionYmm"] = mmY;
                                    newRow["PositionXImg"] = pixXx;
                                    newRow["PositionYImg"] = pixYy;
                                    newRow["ImagePath"] = System.Convert.ToString(resultRow["ImagePath"]);
                                    newRow["ImageName"] = System.Convert.ToString(resultRow["ImageName"]);
                                    posTable.Rows.Add(newRow);

                                    // read the contamination size
                                    int size = selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE ? System.Convert.ToInt32(resultRow["Siz_"]) : System.Convert.ToInt32(resultRow["ContamSize"]);

                                    // Small hits are a 32 x 32 box; hits of size 1000 or more are
                                    // 128 wide, and their height is computed below.
                                    int max_size_x = 32;
                                    if (size >= 1000)
                                        max_size_x = 128;
                                    int max_size_y = 32;
                                    if (size >= 1000)
                                    {
                                        // A large hit is as tall as the screen span between pixel
                                        // columns 0 and 1023 at its encoder position, on the axis
                                        // across the detectors.
                                        System.Drawing.Point t1, t2;
                                        // These use the raw Encoder value and not the clamped
                                        // boardY; only the X part of each converted point is used.
                                        t1 = tankConv_ul.PixelToMM(new System.Drawing.Point(0, System.Convert.ToInt32(resultRow["Encoder"])), i);
                                        t2 = tankConv_ul.PixelToMM(new System.Drawing.Point(1023, System.Convert.ToInt32(resultRow["Encoder"])), i);
                                        max_size_y = Math.Abs(tankConv_ul.MMtoPixelY(t1.X) - tankConv_ul.MMtoPixelY(t2.X));
                                    }

                                    // stretch 'invisible' contaminations along y beyond the end of the board
                                    if (max_size_y > hborder && (pixYy + (max_size_y / 2)) > (hInner + hborder))
                                        max_size_y = (hInner + hborder - pixYy) * 2;

                                    // draw it in scaled colour
                                    System.Drawing.Pen cPen = size < 1000 ? BluePen : RedPen;
                                    g.DrawRectangle(cPen, new System.Drawing.Rectangle(pixXx - (max_size_x / 2), pixYy - (max_size_y / 2), max_size_x, max_size_y));

                                    // add colored numbers around the marker
                                    bool enoughDistance = true;
                                    // A marker within Manhattan distance 48 of any marker already
                                    // labelled gets no text, only its rectangle. For example,
                                    // (520,320) against (500,300) gives 20 + 20 = 40, so it is
                                    // skipped.
                                    foreach (System.Drawing.Point p in usedLocations)
                                        if (Math.Abs(pixXx - p.X) + Math.Abs(pixYy - p.Y) < 48)
                                        {
                                            enoughDistance = false; // not enough distance, won't show the details ...
                                            break;
                                        }
                                    if (enoughDistance) // enough distance
                                    {
                                        int size_number = size;
                                        // Sizes of 1000 or more are shown as 999; the colour still
                                        // tells that the hit is large.
                                        if (size_number > 999)
                                            size_number = 999; // truncate display of contamination size for sensitivity + range detector

                                        usedLocations.Add(new System.Drawing.Point(pixXx, pixYy));

                                        // The X and Y millimetres go 16 pixels apart at the box's
                                        // lower-right corner, and the size goes at its upper-left
                                        // corner.
                                        g.DrawString(String.Format("X:{0}", mmX), fontMin, blackBrush, new System.Drawing.PointF(pixXx + (max_size_x / 2), pixYy + (max_size_y / 2)));
                                        g.DrawString(String.Format("Y:{0}", mmY), fontMin, blackBrush, new System.Drawing.PointF(pixXx + (max_size_x / 2), pixYy + (max_size_y / 2) + 16));
                                        g.DrawString(String.Format("{0}", size_number), fontCont, blackBrush, new System.Drawing.PointF(pixXx - (max_size_x / 2), pixYy - (max_size_y / 2)));
                                    }
                                }
                    }
                }

                XrayConnection.Close();

                g.Flush();
                // The graphics object is disposed before Save so all drawing is in the bitmap. The
                // file is overwritten on every call and is read back from the same path by
                // listView6_SelectedIndexChanged.
                g.Dispose();

                string pName = System.IO.Path.GetTempPath() + "wide_xray_board.png";
                image_to_save.Save(pName);
                return dateTime;
            }
            catch (Exception Ex)
            {
                LogMessageToFile("UpdateContaminationAutoreport() : " + Ex.Message);
                // new DateTime(0) is the failure marker the caller compares against.
                return new DateTime(0);
            }
        }





        /// <summary>
        /// Fills a new DataTable through a SqlDataAdapter on the command's connection. The callers
        /// pass connections that are already open, so the connection stays open. Any exception is
        /// logged and turned into a null return, so callers must check for null before reading
        /// rows.
        /// </summary>
        public static System.Data.DataTable GetDataTable(System.Data.SqlClient.SqlCommand cmd)
        {
            try
            {
                System.Data.SqlClient.SqlDataAdapter da = new System.Data.SqlClient.SqlDataAdapter();
                da.SelectCommand = cmd;
                System.Data.DataTable dt = new System.Data.DataTable();
                da.Fill(dt);
                return dt;
            }
            catch (System.Data.SqlClient.SqlException sqlEx)
            {
                LogMessageToFile("GetDataTable() / SQL : " + sqlEx.Message);
                return null;
            }
            catch (System.Exception ex)
            {
                LogMessageToFile("GetDataTable(): " + ex.Message);
                return null;
            }
        }


        private void listView8_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        private void listView7_SelectedIndexChanged(object sender, EventArgs e)
        {
            try {
                // The flag stops a nested redraw when the selection changes while an update is
                // already running; only the first selected row is used, and its first column holds
                // the board ID.
                if (listView7.SelectedItems.Count > 0 && !bSelectBoardUpdateInProgress)
                {
                    bSelectBoardUpdateInProgress = true;

                    int selectedID = System.Convert.ToInt32(listView7.SelectedItems[0].SubItems[0].Text);
                    UpdateContaminationDisplay(selectedID);
                    bSelectBoardUpdateInProgress = false;
                }
            }
            catch (Exception ex)
            {
                LogMessageToFile("listView7_SelectedIndexChanged(): " + ex.Message);
            }
}

        /// <summary>
        /// The live map's size comes from the picture box's size, so a resize redraws the selected
        /// board. The flag is set for the whole redraw so listView7's handler ignores selection
        /// events raised meanwhile, and it is cleared after the try/catch.
        /// </summary>
        private void pictureBoxXray_Resize(object sender, System.EventArgs e)
        {
            bSelectBoardUpdateInProgress = true;
            try { 
                if (listView7.SelectedItems.Count > 0)
                {
                    int selectedID = System.Convert.ToInt32(listView7.SelectedItems[0].SubItems[0].Text);
                    UpdateContaminationDisplay(selectedID);
                }
            }
            catch (Exception ex)
            {
                LogMessageToFile("pictureBoxXray_Resize(): " + ex.Message);
            }
            bSelectBoardUpdateInProgress = false;
        }

        /// <summary>
        /// Shows the cursor position in millimetres by reversing the live map's scaling with the
        /// fields left by the last UpdateContaminationDisplay. For example, a ratio of 1.0,
        /// mmPerPixelX 0.8 and e.X = 108 give (108 - 8) / 1.0 * 0.8 = 80 mm. Repeated events at the
        /// same position are ignored.
        /// </summary>
        private void pictureBoxXray_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            try {
                if (e.X != lastPicMoveX || e.Y != lastPicMoveY)
                {
                    int w, h;

                    // 16 is twice the 8-pixel margin used when drawing.
                    w = pictureBoxXray.Size.Width - 16;
                    h = pictureBoxXray.Size.Height - 16;

                    int wborder = 8;
                    int hborder = 8;

                    lastPicMoveX = e.X;
                    lastPicMoveY = e.Y;

                    // listView8 has rows only after a plot has set the ratios, so this check also
                    // keeps the division from using ratios that were never set.
                    if (listView8.Items.Count > 0)
                    {
                        if (e.X >= wborder && e.X <= wborder + w && e.Y >= hborder && e.Y <= hborder + h)
                        {
                            int x = System.Convert.ToInt32(((e.X - wborder) / xray_ratio_x) * mmPerPixelX);
                            int y = System.Convert.ToInt32(((e.Y - hborder) / xray_ratio_y) * mmPerPixelY);

                            string s = String.Format("X:{0} mm, Y:{1} mm", x, y);
                            int mouseX = e.X + 8;
                            // The tooltip goes 8 pixels right of the cursor and 16 above it, held
                            // at 0 at the top edge.
                            int mouseY = (e.Y - 16) >= 0 ? (e.Y - 16) : 0;
                            toolTipButtons.Show(s, pictureBoxXray, mouseX, mouseY);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogMessageToFile("pictureBoxXray_MouseMove() : " + ex.Message);
            }
        }

        private void pictureBoxXray_MouseLeave(object sender, System.EventArgs e)
        {
            toolTipButtons.Hide(pictureBoxXray);
        }

        private void pictureBoxXray_DoubleClick(object sender, System.EventArgs e)
        {
            // Shows the raw client pixel position in the third status strip item;
            // lastStatusNoteTime records when that note was posted.
            System.Drawing.Point p = this.pictureBoxXray.PointToClient(System.Windows.Forms.Cursor.Position);
            statusStrip1.Items[2].Text = String.Format("X:{0} , Y:{1} ", p.X, p.Y);
            lastStatusNoteTime = DateTime.Now;
        }

        private void numericUpDown1_ValueChanged(object sender, EventArgs e)
        {
            // Each batch setting is saved as soon as it changes and then reset on all units
            // through the coordinator.
            Properties.Settings.Default.MaxBatchSizeCW = System.Convert.ToInt32(numericUpDown1.Value);
            Properties.Settings.Default.Save();
            _coordinator.ResetMaxBatchSizeAllUnits();
        }

        private void numericUpDown2_ValueChanged(object sender, EventArgs e)
        {
            Properties.Settings.Default.MaxBatchTimeCW = System.Convert.ToInt32(numericUpDown2.Value);
            Properties.Settings.Default.Save();
            _coordinator.ResetMaxBatchTimeAllUnits();
        }

        private void checkBox1_CheckedChanged(object sender, EventArgs e)
        {
            Properties.Settings.Default.AutoBatchByCountCW = checkBox1.Checked;
            // The count input is enabled only while batching by count is switched on.
            numericUpDown1.Enabled = Properties.Settings.Default.AutoBatchByCountCW;
            Properties.Settings.Default.Save();
            _coordinator.ResetMaxBatchSizeAllUnits();
        }

        private void checkBox2_CheckedChanged(object sender, EventArgs e)
        {
            Properties.Settings.Default.AutoBatchByTimeCW = checkBox2.Checked;
            // The time input is enabled only while batching by time is switched on.
            numericUpDown2.Enabled = Properties.Settings.Default.AutoBatchByTimeCW;
            Properties.Settings.Default.Save();
            _coordinator.ResetMaxBatchTimeAllUnits();
        }

        /// <summary>
        /// Refills the product combo box with "code - name" entries and selects the first one
        /// added; the product assignments are then shown only for a unit number above 0.
        /// </summary>
        private void updateProductDisplay()
        {
            bool first_set = true;
            comboBoxProducts.Items.Clear();
            foreach (System.Data.DataRow drow in cWDataSet.ProductNames)
            {
                string added_line = drow["ProductCode"].ToString() + " - " + drow["ProductName"].ToString();
                comboBoxProducts.Items.Add(added_line);
                if (first_set)
                {
                    comboBoxProducts.SelectedIndex = comboBoxProducts.Items.IndexOf(added_line);
                    first_set = false;
                }
            }

            int unitNr = getSelectedUnitNr();
            if (unitNr > 0)
                displayAssignedProducts(unitNr);
        }

        private void displayAssignedProducts(int unitNr)
        {
        }

        private void buttonAssign_Click(object sender, EventArgs e)
        {
        }

        private void listView9_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
        }

        /// <summary>
        /// Adds a "New Group" node under treeView2.TopNode, which is the first visible node, so the
        /// parent depends on how far the tree is scrolled. It sets btvGroupAdded and opens the new
        /// label for editing. BeginUpdate and EndUpdate hold back repainting while the node is
        /// inserted.
        /// </summary>
        private void addNewGroupToolStripMenuItem_Click(object sender, EventArgs e)
        {
            System.Windows.Forms.TreeNode topNode = treeView2.TopNode;

            if (topNode != null)
            {
                treeView2.BeginUpdate();
                System.Windows.Forms.TreeNode nodeNew = new System.Windows.Forms.TreeNode("New Group", 0, 0);
                nodeNew.ContextMenuStrip = contextMenuStripGroups;
                topNode.Nodes.Add(nodeNew);
                btvGroupAdded = true;
                treeView2.EndUpdate();
                treeView2.Refresh();
                treeView2.SelectedNode = nodeNew;
                treeView2.SelectedNode.BeginEdit();
            }
        }

        /// <summary>
        /// Adds a "New Product" node under the selected node with one child holding "000000". That
        /// child is kept in autoProductCodeNode, btvProductAdded is set, and the product name is
        /// opened for editing.
        /// </summary>
        private void addGroupToolStripMenuItem_Click(object sender, EventArgs e)
        {
            System.Windows.Forms.TreeNode selectedNode = treeView2.SelectedNode;

            if (selectedNode != null)
            {
                treeView2.BeginUpdate();
                System.Windows.Forms.TreeNode nodeNew = new System.Windows.Forms.TreeNode("New Product", 0, 0);
                nodeNew.ContextMenuStrip = contextMenuStripProducts;
                System.Windows.Forms.TreeNode innerNewNode = new System.Windows.Forms.TreeNode("000000", 0, 0);
                nodeNew.Nodes.Add(innerNewNode);
                autoProductCodeNode = innerNewNode;
                selectedNode.Nodes.Add(nodeNew);
                btvProductAdded = true;
                treeView2.EndUpdate();
                treeView2.Refresh();
                treeView2.SelectedNode = nodeNew;
                treeView2.SelectedNode.BeginEdit();
            }
        }

        private void treeView2_AfterLabelEdit(object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
        {
        }

        private void deleteProductToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        private void deleteGroupToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        private void treeView2_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // A right click selects the node under the cursor so the context-menu handlers, which
            // act on SelectedNode, use that node; on empty space SelectedNode becomes null.
            if (e.Button == System.Windows.Forms.MouseButtons.Right)
                this.treeView2.SelectedNode = this.treeView2.GetNodeAt(e.X, e.Y);
        }

        private void treeView2_BeforeLabelEdit(object sender, System.Windows.Forms.NodeLabelEditEventArgs e)
        {
            // Nodes tagged -101010101 cannot be renamed; a null Tag converts to 0, so untagged
            // nodes stay editable.
            if (System.Convert.ToInt32(e.Node.Tag) == -101010101)
            {
                e.CancelEdit = true;
                return;
            }
        }

        private void listView9_MouseClick(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // The context menu opens only on a right click while an item is selected. The first
            // selected item is stored in ListVItem for the menu handler, and the click point is
            // converted to screen coordinates for Show.
            if ((sender as System.Windows.Forms.ListView).SelectedItems.Count == 0)
                return;

            if (e.Button == System.Windows.Forms.MouseButtons.Right)
            {
                ListVItem = (sender as System.Windows.Forms.ListView).SelectedItems[0];
                System.Drawing.Point ptContextMenuPointOnScreen = (sender as System.Windows.Forms.ListView).PointToScreen(new System.Drawing.Point(e.X, e.Y));
                contextMenuStripProductAssignments.Show(ptContextMenuPointOnScreen);
            }
        }

        private void removeAssignmentToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        private void listView6_SelectedIndexChanged(object sender, EventArgs e)
        {
            try { 
                // Only G160 and XPB units render the report image here. With no row selected, the
                // last board the user picked is shown, or else lastXrayBoardID, so automatic
                // updates keep a display.
                if (selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE || selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_XPB_DATABASE)
                {
                    int BoardIDValue = lastSelectedBoardID > 0 ? lastSelectedBoardID : lastXrayBoardID; // for automatic display

                    if (listView6.SelectedItems.Count > 0)
                    {
                        BoardIDValue = System.Convert.ToInt32(listView6.SelectedItems[0].SubItems[0].Text); // user action display
                        lastSelectedBoardID = BoardIDValue;
                    }

                    if (BoardIDValue > 0)
                    {
                        if (pictureBox5.Image != null)
                        {
                            // The previous bitmap was loaded from wide_xray_board.png and GDI+
                            // keeps that file locked until the bitmap is disposed, so it must be
                            // released before the render overwrites the file.
                            pictureBox5.Image.Dispose();
                            pictureBox5.Image = null;
                        }
                        // The position table is cleared because the render only appends rows.
                        posTableWide.Clear();
                        // A failed render leaves the picture empty. The image is loaded from the file
                        // just written. Any error here is silently ignored.
                        if (UpdateContaminationAutoreport(BoardIDValue, posTableWide, true) == new DateTime(0))
                            return;
                        System.Drawing.Bitmap img = new System.Drawing.Bitmap(System.IO.Path.GetTempPath() + "wide_xray_board.png");
                        if (img != null)
                            pictureBox5.Image = img;

                        labelXrayEvents.Text = "Board ID " + BoardIDValue.ToString();
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Keeps the part after the last backslash and joins it to shareDirectory, for example
        /// "a\b\c.png" with share "S" gives "S\c.png"; a name without a backslash is used whole.
        /// </summary>
        private string TranslateXrayImageName(string dbName, string shareDirectory)
        {
            string[] arr = dbName.Split('\\');
            return shareDirectory + "\\" + arr[arr.Length - 1];
        }

        private void listView6_DoubleClick(object sender, EventArgs e)
        {
            if (listView6.SelectedItems.Count > 0)
            {
                // Only the G20/G40 unit type opens a viewer; the fifth column holds the database
                // image path, which is mapped to the share folder and opened only if the file
                // exists.
                if (this.selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G20_G40_DATABASE) // XIA DOUBLE XRAY Camera Unit
                {
                    string pName = TranslateXrayImageName(listView6.SelectedItems[0].SubItems[4].Text, this.selectedImageDirectory);
                    if (System.IO.File.Exists(pName))
                        ShowImageViewer(pName);
                }
            }
            // The click time is recorded on every double click, with or without a selection.
            lastListView6Click = System.DateTime.Now;
        }
    }
}
