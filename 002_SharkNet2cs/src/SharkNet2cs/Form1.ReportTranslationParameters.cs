/*
 * Builds the named parameter lists that the ReportViewer reports receive, one set per ReportTyp.
 * Each list holds translated caption strings from the per-report resource classes, the selected
 * unit, the start and stop times from the form's date and time pickers, and the current culture's
 * date and time patterns. AddTranslationParameters does all the collecting. The
 * Get...ReportParameter methods call it for one report type, then pass the list by reference to
 * SetReportParameter to put caller-supplied values in place of the defaults it wrote. The public
 * overloads also set the unit and time range from their arguments rather than from the form.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace SharkNet2cs
{
    public partial class Form1 : Form
    {
        // Build translated report parameternames for SNET2 reports
        private List<ReportParameter> AddTranslationParameters(ReportTyp rep, bool NewParameterSheet = false)
        {
            // The list is filled in place as each branch runs. If an exception is thrown part way,
            // the entries added before it are still returned. A ReportTyp with no branch below
            // yields an empty list.
            List<ReportParameter> rparms = new List<ReportParameter>();

            // Every read of form controls, settings and resource strings happens inside this try,
            // so a failure is logged rather than thrown to the caller building the report.
            try
            {
                // Zero or below counts as no single unit selected, since every check below uses
                // UnitNr > 0; the report then covers the whole network.
                int UnitNr = getSelectedUnitNr();
                // For UnitNr 3 the title is the device name of unit 3. For UnitNr 0 with an empty
                // NetName setting it is the AllUnits resource alone, and with NetName "Line" it
                // becomes "Line - " followed by AllUnits. Trim strips leading and trailing
                // whitespace in every case.
                string UnitName = (UnitNr > 0 ? SNETDevices.GetUnitName(UnitNr) : (SharkNet2cs.Properties.Settings.Default.NetName == "" ? SharkNet2cs.Properties.Resources.AllUnits : (SharkNet2cs.Properties.Settings.Default.NetName + " - " + SharkNet2cs.Properties.Resources.AllUnits))).Trim();
                // The calendar day comes from the date picker and the clock time from the time
                // picker. Milliseconds are dropped, so a time picker at 14:30:05.750 yields
                // 14:30:05.
                DateTime startTime = new DateTime(datePickerStart.Value.Year, datePickerStart.Value.Month, datePickerStart.Value.Day, timePickerStart.Value.Hour, timePickerStart.Value.Minute, timePickerStart.Value.Second);
                // Built the same way as startTime, from the end pickers; nothing here checks that
                // the stop lies after the start.
                DateTime stopTime = new DateTime(datePickerEnd.Value.Year, datePickerEnd.Value.Month, datePickerEnd.Value.Day, timePickerEnd.Value.Hour, timePickerEnd.Value.Minute, timePickerEnd.Value.Second);
                // Stays empty inside this method, so every ProductTitle below resolves to an empty
                // string. The IFS and statistics wrappers later set a real product number and
                // title.
                string ProductNr = string.Empty;

                // Metal event report: captions come from MetalReport, plus culture, filter,
                // product and batch fields.
                if (rep == ReportTyp.Metal)
                {
                    // Both filter values reach the report as empty strings.
                    string filterTitle = string.Empty; 
                    string filterSetting = string.Empty; 
                    rparms.Add(new ReportParameter("UnitName", UnitName));
                    rparms.Add(new ReportParameter("UnitNr", UnitNr.ToString()));
                    rparms.Add(new ReportParameter("StartTime", startTime.ToString()));
                    rparms.Add(new ReportParameter("StopTime", stopTime.ToString()));
                    rparms.Add(new ReportParameter("txtPrintDate", MetalReport.PrintDate));
                    rparms.Add(new ReportParameter("txtMetalReport", MetalReport.MetalReportTitle));
                    rparms.Add(new ReportParameter("txtSharknetUnit", MetalReport.SharknetUnitNr));
                    rparms.Add(new ReportParameter("txtTotalEvents", MetalReport.TotalNumberMetalEvents));
                    rparms.Add(new ReportParameter("txtTimeInterval", MetalReport.TimeInterval));
                    rparms.Add(new ReportParameter("txtChartHeader", MetalReport.AmplitudeMetalEventsTitle));
                    rparms.Add(new ReportParameter("txtDateTime", MetalReport.DateTime));
                    rparms.Add(new ReportParameter("txtAmplitude", MetalReport.Amplitude));
                    rparms.Add(new ReportParameter("txtPhase", MetalReport.Phase));
                    // The unit number caption is blanked when one unit is selected. For all units
                    // it carries the MetalReport.UnitNr caption.
                    rparms.Add(new ReportParameter("txtUnitNr", (UnitNr > 0 ? string.Empty : MetalReport.UnitNr)));
                    rparms.Add(new ReportParameter("txtMetalCounter", MetalReport.MetalCounter));
                    // The position caption is filled only when the CombiSystem setting is on;
                    // otherwise it is empty.
                    rparms.Add(new ReportParameter("txtPosition", (!SharkNet2cs.Properties.Settings.Default.CombiSystem ? string.Empty : MetalReport.Position)));
                    rparms.Add(new ReportParameter("txtPage", MetalReport.Page));
                    rparms.Add(new ReportParameter("txtMetalID", MetalReport.MetalID));
                    rparms.Add(new ReportParameter("txtProductCounter", MetalReport.ProductCounter));
                    // The culture follows the Language setting here, whereas the parameter sheet
                    // below is fixed to en-US.
                    rparms.Add(new ReportParameter("CultureInfo", SharkNet2cs.Properties.Settings.Default.Language));
                    // Patterns are read from the current thread's culture at the moment the list
                    // is built, so they follow whatever culture that thread has then.
                    rparms.Add(new ReportParameter("txtTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern));
                    rparms.Add(new ReportParameter("txtDatePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern));
                    rparms.Add(new ReportParameter("txtFilterTitle", filterTitle));
                    rparms.Add(new ReportParameter("txtFilterSettings", filterSetting));
                    rparms.Add(new ReportParameter("ProductNr", ProductNr));
                    // ProductNr is empty at this point, so ProductTitle is empty too.
                    rparms.Add(new ReportParameter("ProductTitle", ProductNr != string.Empty ? MetalReport.ProductTitle : string.Empty));
                    rparms.Add(new ReportParameter("txtBatch", MetalReport.Batch));
                }
                else if (rep == ReportTyp.UnitEvents)
                {
                    // Unit events report: the same unit and time fields as the metal report, with
                    // EventReport captions and no culture, filter or batch entries.
                    rparms.Add(new ReportParameter("UnitName", UnitName));
                    rparms.Add(new ReportParameter("UnitNr", UnitNr.ToString()));
                    rparms.Add(new ReportParameter("StartTime", startTime.ToString()));
                    rparms.Add(new ReportParameter("StopTime", stopTime.ToString()));
                    rparms.Add(new ReportParameter("txtPrintDate", EventReport.PrintDate));
                    rparms.Add(new ReportParameter("txtEventReport", EventReport.EventReportTitle));
                    rparms.Add(new ReportParameter("txtSharknetUnit", EventReport.SharknetUnitNr));
                    rparms.Add(new ReportParameter("txtNumberEvents", EventReport.TotalNumberOfEvents));
                    rparms.Add(new ReportParameter("txtTimeInterval", EventReport.TimeInterval));
                    rparms.Add(new ReportParameter("txtDateTime", EventReport.DateTime));
                    rparms.Add(new ReportParameter("txtEventText", EventReport.EventText));
                    // Unlike the metal report, the unit number caption is kept even when one unit
                    // is selected.
                    rparms.Add(new ReportParameter("txtUnitNr", EventReport.UnitNr));
                    rparms.Add(new ReportParameter("txtPage", EventReport.Page));
                    rparms.Add(new ReportParameter("txtTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern));
                    rparms.Add(new ReportParameter("txtDatePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern));
                    rparms.Add(new ReportParameter("ProductNr", ProductNr));
                    rparms.Add(new ReportParameter("ProductTitle", ProductNr != string.Empty ? EventReport.ProductTitle : string.Empty));
                }
                else if (rep == ReportTyp.Parameter)
                {
                    // These identity strings start empty or as "N/A" and are not changed in this
                    // method, so the conditional captions below take their empty-input branch.
                    string tagID = string.Empty;
                    string versionSW = "N/A";
                    string idString = string.Empty;
                    string idString2 = string.Empty;
                    string idString3 = string.Empty;  
                    string ipString = string.Empty;
                    string macString = string.Empty;

                    // Parameter sheet: the shared header captions come first, then one of two
                    // caption sets chosen by NewParameterSheet.
                    rparms.Add(new ReportParameter("UnitName", UnitName));
                    rparms.Add(new ReportParameter("UnitNr", UnitNr.ToString()));
                    rparms.Add(new ReportParameter("StartTime", startTime.ToString()));
                    rparms.Add(new ReportParameter("StopTime", stopTime.ToString()));
                    rparms.Add(new ReportParameter("txtPrintDate", ParameterReport.PrintDate));
                    rparms.Add(new ReportParameter("txtParameterSheet", ParameterReport.ParameterReportTitle));
                    rparms.Add(new ReportParameter("txtSharknetUnit", ParameterReport.SharknetUnitNr));
                    rparms.Add(new ReportParameter("txtSettingsAt", ParameterReport.ParameterSettingsTime));
                    rparms.Add(new ReportParameter("txtSoftwareVersion", ParameterReport.SoftwareVersion));
                    rparms.Add(new ReportParameter("txtParameterName", ParameterReport.ParameterName));
                    rparms.Add(new ReportParameter("txtParameterValue", ParameterReport.ParameterValue));
                    rparms.Add(new ReportParameter("txtPage", ParameterReport.Page));
                    rparms.Add(new ReportParameter("txtAllUnits", ParameterReport.AllUnits));
                    // Fixed to en-US regardless of the Language setting.
                    rparms.Add(new ReportParameter("CultureInfo", "en-US"));
                    rparms.Add(new ReportParameter("txtTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern));
                    rparms.Add(new ReportParameter("txtDatePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern));
                    // versionSW is still "N/A" here, so that text reaches the report.
                    rparms.Add(new ReportParameter("VersionSW", versionSW));

                    // The new sheet layout gets the group caption and the device identity fields.
                    // The older layout instead gets captions for the global and product parameter
                    // sections.
                    if (NewParameterSheet)
                    {
                        rparms.Add(new ReportParameter("txtGroup", ParameterReport.Group));
                        rparms.Add(new ReportParameter("IDString", idString));
                        // The caption switches to the device number label only when both tagID and
                        // idString2 are non-empty; otherwise the generic ID string label is used.
                        rparms.Add(new ReportParameter("txtIDString", (tagID != string.Empty && idString2 != string.Empty ? ParameterReport.txtDeviceNr : ParameterReport.txtIDString)));
                        rparms.Add(new ReportParameter("IDString2", idString2));
                        // Follows the same rule as the line above: the project number label
                        // appears only when both tagID and idString2 are set, and the caption is
                        // empty otherwise.
                        rparms.Add(new ReportParameter("txtIDString2", (tagID != string.Empty && idString2 != string.Empty ? ParameterReport.txtProjectNr : string.Empty)));
                        rparms.Add(new ReportParameter("IDString3", idString3));
                        // The module number label and the fourth ID pair depend only on idString3.
                        rparms.Add(new ReportParameter("txtIDString3", (idString3 != string.Empty ? ParameterReport.txtModuleNr : string.Empty)));
                        // When idString3 is present, both fourth entries become a single space
                        // rather than an empty string.
                        rparms.Add(new ReportParameter("IDString4", (idString3 != string.Empty ? " " : string.Empty)));
                        rparms.Add(new ReportParameter("txtIDString4", (idString3 != string.Empty ? " " : string.Empty)));                  
                        rparms.Add(new ReportParameter("IPAddress", ipString));
                        // IP and MAC captions are shown only as a pair. If either string is empty,
                        // both captions become empty.
                        rparms.Add(new ReportParameter("txtIPAddress", (ipString != string.Empty && macString != string.Empty ? ParameterReport.txtIPAddress : string.Empty)));
                        rparms.Add(new ReportParameter("MACAddress", macString));
                        rparms.Add(new ReportParameter("txtMACAddress", (ipString != string.Empty && macString != string.Empty ? ParameterReport.txtMACAddress : string.Empty)));
                    }
                    else
                    {
                        // Older sheet layout: section captions instead of device identity fields.
                        rparms.Add(new ReportParameter("txtGlobalParameters", ParameterReport.GlobalParameters));
                        rparms.Add(new ReportParameter("txtProductParameters", ParameterReport.ProductParameters));
                    }
                }
                else if (rep == ReportTyp.IFS_HACCP)
                {
                    // Default count of zero; GetIFSReportParameter overwrites ProductCounter with
                    // the caller's value.
                    int ProductCounter = 0;

                    rparms.Add(new ReportParameter("UnitName", UnitName));
                    rparms.Add(new ReportParameter("UnitNr", UnitNr.ToString()));
                    rparms.Add(new ReportParameter("StartTime", startTime.ToString()));
                    rparms.Add(new ReportParameter("StopTime", stopTime.ToString()));
                    rparms.Add(new ReportParameter("txtPrintDate", IFSReport.PrintDate));
                    rparms.Add(new ReportParameter("txtIFSReport", IFSReport.IFSReportTitle));
                    rparms.Add(new ReportParameter("txtMetalDetector", IFSReport.MetalDetector));
                    rparms.Add(new ReportParameter("txtSharknetUnitNr", IFSReport.SharknetUnitNr));
                    rparms.Add(new ReportParameter("txtMetalEvents", IFSReport.MetalEvents));
                    rparms.Add(new ReportParameter("txtTotalPVSTests", IFSReport.TotalPVSTests));
                    rparms.Add(new ReportParameter("txtSuccessfullPVSTests", IFSReport.SuccessfulPVSTests));
                    rparms.Add(new ReportParameter("txtFailedPVSTests", IFSReport.FailedPVSTests));
                    rparms.Add(new ReportParameter("txtTotalProducts", IFSReport.TotalNumberProducts));
                    rparms.Add(new ReportParameter("txtTimeInterval", IFSReport.TimeInterval));
                    rparms.Add(new ReportParameter("txtDateTime", IFSReport.DateTime));
                    rparms.Add(new ReportParameter("txtEventText", IFSReport.EventText));
                    rparms.Add(new ReportParameter("txtUnitNr", IFSReport.UnitNr));
                    rparms.Add(new ReportParameter("txtPageNr", IFSReport.Page));
                    rparms.Add(new ReportParameter("txtTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern));
                    rparms.Add(new ReportParameter("txtDatePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern));
                    rparms.Add(new ReportParameter("ProductCounter", ProductCounter.ToString()));
                    rparms.Add(new ReportParameter("ProductNr", ProductNr));
                    rparms.Add(new ReportParameter("ProductTitle", ProductNr != string.Empty ? IFSReport.ProductTitle : string.Empty));
                }
                else if (rep == ReportTyp.Image)
                {
                    // Single reject image report: the reject values are read from the form's Xray
                    // fields at call time, so they reflect whatever those fields hold then.
                    rparms.Add(new ReportParameter("UnitName", UnitName));
                    rparms.Add(new ReportParameter("UnitNr", UnitNr.ToString()));
                    rparms.Add(new ReportParameter("StartTime", startTime.ToString()));
                    rparms.Add(new ReportParameter("StopTime", stopTime.ToString()));
                    // Each numeric Xray field is converted with ToString, so the time takes the
                    // current culture's default format.
                    rparms.Add(new ReportParameter("RejectTime", XrayRejectTime.ToString()));
                    rparms.Add(new ReportParameter("RejectCounter", XrayRejectCounter.ToString()));
                    rparms.Add(new ReportParameter("RejectID", XrayRejectID.ToString()));
                    rparms.Add(new ReportParameter("TotalCounter", XrayTotalCounter.ToString()));
                    rparms.Add(new ReportParameter("ImageName", XrayRejectImage));
                    rparms.Add(new ReportParameter("ProductName", XrayProductName));
                    rparms.Add(new ReportParameter("ProductNr", XrayProductNumber.ToString()));
                    rparms.Add(new ReportParameter("LogoName", SharkNet2cs.Properties.Settings.Default.ImageLogoName));
                    rparms.Add(new ReportParameter("txtTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern));
                    rparms.Add(new ReportParameter("txtDatePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern));
                }
                else if (rep == ReportTyp.XRay_IFS_HACCP)
                {
                    // Only the unit, range, counter and patterns are sent;
                    // GetXrayIFSReportParameter replaces the zero counter.
                    int ProductCounter = 0;

                    rparms.Add(new ReportParameter("UnitName", UnitName));
                    rparms.Add(new ReportParameter("UnitNr", UnitNr.ToString()));
                    rparms.Add(new ReportParameter("StartTime", startTime.ToString()));
                    rparms.Add(new ReportParameter("StopTime", stopTime.ToString()));
                    rparms.Add(new ReportParameter("ProductCounter", ProductCounter.ToString()));
                    rparms.Add(new ReportParameter("txtTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern));
                    rparms.Add(new ReportParameter("txtDatePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern));
                }
                else if (rep == ReportTyp.WideXRay)
                {
                    // These defaults stay in place until GetWideXRayReportParameter sets the real
                    // reject time and board id. A direct call keeps the build time and id 0.
                    DateTime RejectTime = DateTime.Now;
                    int BoardID = 0;

                    rparms.Add(new ReportParameter("UnitName", UnitName));
                    rparms.Add(new ReportParameter("UnitNr", UnitNr.ToString()));
                    rparms.Add(new ReportParameter("StartTime", startTime.ToString()));
                    rparms.Add(new ReportParameter("StopTime", stopTime.ToString()));
                    // RejectTime and RejectID here use the defaults above, not the Xray fields
                    // that the image report reads.
                    rparms.Add(new ReportParameter("RejectTime", RejectTime.ToString()));
                    rparms.Add(new ReportParameter("RejectCounter", XrayRejectCounter.ToString()));
                    rparms.Add(new ReportParameter("RejectID", BoardID.ToString()));
                    rparms.Add(new ReportParameter("TotalCounter", XrayTotalCounter.ToString()));
                    // GetTempPath returns a path ending with a directory separator, so plain
                    // concatenation gives a full file path in the temp folder.
                    rparms.Add(new ReportParameter("ImageName", Path.GetTempPath() + "wide_xray_board.png"));
                    rparms.Add(new ReportParameter("ProductName", XrayProductName));
                    rparms.Add(new ReportParameter("ProductNr", XrayProductNumber.ToString()));
                    rparms.Add(new ReportParameter("LogoName", SharkNet2cs.Properties.Settings.Default.ImageLogoName));
                    rparms.Add(new ReportParameter("txtTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern));
                    rparms.Add(new ReportParameter("txtDatePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern));
                }
                else if (rep == ReportTyp.CombiTU)
                {                    
                    // Combi TU board report: the board time and metal id come from form fields,
                    // while the counters, product name and number are fixed literals.
                    rparms.Add(new ReportParameter("UnitName", UnitName));
                    rparms.Add(new ReportParameter("UnitNr", UnitNr.ToString()));
                    rparms.Add(new ReportParameter("StartTime", startTime.ToString()));
                    rparms.Add(new ReportParameter("StopTime", stopTime.ToString()));
                    rparms.Add(new ReportParameter("RejectTime", CombiTuBoardTime.ToString()));
                    // Both counters are fixed at "0" for this report.
                    rparms.Add(new ReportParameter("RejectCounter", "0"));
                    rparms.Add(new ReportParameter("RejectID", CombiTuBoardIdMetal.ToString()));
                    rparms.Add(new ReportParameter("TotalCounter", "0"));
                    rparms.Add(new ReportParameter("ImageName", Path.GetTempPath() + "combi_tu_board.png"));
                    // The report always shows this literal text and product number 1.
                    rparms.Add(new ReportParameter("ProductName", "Product name"));
                    rparms.Add(new ReportParameter("ProductNr", "1"));
                    rparms.Add(new ReportParameter("LogoName", SharkNet2cs.Properties.Settings.Default.ImageLogoName));
                    rparms.Add(new ReportParameter("txtTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern));
                    rparms.Add(new ReportParameter("txtDatePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern));
                }
                else if (rep == ReportTyp.Statistics)
                {
                    rparms.Add(new ReportParameter("UnitName", UnitName));
                    rparms.Add(new ReportParameter("UnitNr", UnitNr.ToString()));
                    // The statistics window ignores the start pickers and spans one year ending at
                    // stopTime. For example, a stop at 08:00 gives a start at 08:00 on the same
                    // calendar day one year earlier.
                    rparms.Add(new ReportParameter("StartTime", stopTime.AddYears(-1).ToString()));
                    rparms.Add(new ReportParameter("StopTime", stopTime.ToString()));
                    rparms.Add(new ReportParameter("ProductNr", ProductNr));
                    rparms.Add(new ReportParameter("ProductTitle", ProductNr != string.Empty ? StatisticReport.ProductTitle : string.Empty));
                    rparms.Add(new ReportParameter("txtPrintDate", StatisticReport.PrintDate));
                    rparms.Add(new ReportParameter("txtStatisticsReport", StatisticReport.StatisticReportTitle));
                    rparms.Add(new ReportParameter("txtSharknetUnit", StatisticReport.SharknetUnitNr));
                    rparms.Add(new ReportParameter("txtTimeInterval", StatisticReport.TimeInterval));
                    rparms.Add(new ReportParameter("txtChartHeader", StatisticReport.Chart1HeaderText));
                    rparms.Add(new ReportParameter("txtChartHeader2", StatisticReport.Chart2HeaderText));
                    rparms.Add(new ReportParameter("txtChartHeader3", StatisticReport.Chart3HeaderText));
                    rparms.Add(new ReportParameter("txtChartHeader4", StatisticReport.Chart4HeaderText));
                    rparms.Add(new ReportParameter("txtChartHeader5", StatisticReport.Chart5HeaderText));
                    rparms.Add(new ReportParameter("txtChartHeader6", StatisticReport.Chart6HeaderText));
                    rparms.Add(new ReportParameter("txtChartHeader7", StatisticReport.Chart7HeaderText));
                    rparms.Add(new ReportParameter("txtChartHeader8", StatisticReport.Chart8HeaderText));
                    rparms.Add(new ReportParameter("txtChartHeader9", StatisticReport.Chart9HeaderText));
                    rparms.Add(new ReportParameter("txtChartHeader10", StatisticReport.Chart10HeaderText));
                    rparms.Add(new ReportParameter("txtChartHeader11", StatisticReport.Chart11HeaderText));
                    rparms.Add(new ReportParameter("txtChartHeader12", StatisticReport.Chart12HeaderText));
                    rparms.Add(new ReportParameter("txtIntervalTitleHour", StatisticReport.IntervalTitleHour));
                    rparms.Add(new ReportParameter("txtIntervalTitleDay", StatisticReport.IntervalTitleDay));
                    rparms.Add(new ReportParameter("txtIntervalTitleWeek", StatisticReport.IntervalTitleWeek));
                    rparms.Add(new ReportParameter("txtIntervalTitleMonth", StatisticReport.IntervalTitleMonth));
                    rparms.Add(new ReportParameter("txtIntervalTitleYear", StatisticReport.IntervalTitleYear));
                    rparms.Add(new ReportParameter("txtPage", StatisticReport.Page));
                    // Only this report also gets the short time pattern, alongside the long one.
                    rparms.Add(new ReportParameter("txtShortTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortTimePattern));
                    rparms.Add(new ReportParameter("txtTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern));
                    rparms.Add(new ReportParameter("txtDatePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern));
                }
            }
            catch (Exception ex)
            {
                // Only the message is logged, prefixed with the method name; the list built so far
                // is then returned.
                LogMessageToFile("AddTranslationParameters() : " + ex.Message);
            }

            return rparms;
        }

        private List<ReportParameter> GetStatisticsReportParameter(string ProductNr)
        {
            // ProductNr arrives empty from the base list. The two calls below set the caller's
            // number and pick the title from it, so an empty number still yields an empty title.
            List<ReportParameter> rparms = AddTranslationParameters(ReportTyp.Statistics);
            SetReportParameter(ref rparms, "ProductNr", ProductNr);
            SetReportParameter(ref rparms, "ProductTitle", ProductNr != string.Empty ? StatisticReport.ProductTitle : string.Empty);
            return rparms;
        }

        private List<ReportParameter> GetCombiTUReportParameter()
        {
            // No values beyond the base list are set for this report.
            return AddTranslationParameters(ReportTyp.CombiTU);
        }

        private List<ReportParameter> GetWideXRayReportParameter(DateTime rejectTime, int boardID)
        {
            // The real reject time and board id replace the defaults from the base list; for
            // example, boardID 7 turns RejectID "0" into "7".
            List<ReportParameter> rparms = AddTranslationParameters(ReportTyp.WideXRay);
            SetReportParameter(ref rparms, "RejectTime", rejectTime.ToString());
            SetReportParameter(ref rparms, "RejectID", boardID.ToString());
            return rparms;
        }

        private List<ReportParameter> GetXrayIFSReportParameter(int ProductCounter = 0)
        {
            // The default argument of 0 matches the base list's own zero, so a call with no
            // argument leaves the count at "0".
            List<ReportParameter> rparms = AddTranslationParameters(ReportTyp.XRay_IFS_HACCP);
            SetReportParameter(ref rparms, "ProductCounter", ProductCounter.ToString());
            return rparms;
        }

        public List<ReportParameter> GetXrayIFSReportParameter(string UnitName, int UnitNr, DateTime startTime, DateTime stopTime, int ProductCounter = 0)
        {
            // The full x-ray IFS list is built first, then the unit and range are set from the
            // arguments, so these take the place of the values read from the pickers and the
            // selected unit.
            List<ReportParameter> rparms = GetXrayIFSReportParameter(ProductCounter);
            SetReportParameter(ref rparms, "UnitName", UnitName);
            SetReportParameter(ref rparms, "UnitNr", UnitNr.ToString());
            SetReportParameter(ref rparms, "StartTime", startTime.ToString());
            SetReportParameter(ref rparms, "StopTime", stopTime.ToString());
            return rparms;
        }

        private List<ReportParameter> GetImageReportParameter()
        {
            // Uses the base image list unchanged, so the Xray form fields must be set before this
            // is called.
            return AddTranslationParameters(ReportTyp.Image);
        }

        private List<ReportParameter> GetIFSReportParameter(string ProductNr, int ProductCounter)
        {
            // Sets the counter, number and title in that order. The title is chosen from the new
            // ProductNr: "12" gives IFSReport.ProductTitle, while "" leaves it empty.
            List<ReportParameter> rparms = AddTranslationParameters(ReportTyp.IFS_HACCP);
            SetReportParameter(ref rparms, "ProductCounter", ProductCounter.ToString());
            SetReportParameter(ref rparms, "ProductNr", ProductNr);
            SetReportParameter(ref rparms, "ProductTitle", ProductNr != string.Empty ? IFSReport.ProductTitle : string.Empty);
            return rparms;
        }

        public List<ReportParameter> GetIFSReportParameter(string UnitName, int UnitNr, DateTime startTime, DateTime stopTime, string ProductNr, int ProductCounter)
        {
            // Same layering as the x-ray overload: product values first, then the unit and range
            // from the arguments.
            List<ReportParameter> rparms = GetIFSReportParameter(ProductNr, ProductCounter);
            SetReportParameter(ref rparms, "UnitName", UnitName);
            SetReportParameter(ref rparms, "UnitNr", UnitNr.ToString());
            SetReportParameter(ref rparms, "StartTime", startTime.ToString());
            SetReportParameter(ref rparms, "StopTime", stopTime.ToString());
            return rparms;
        }

    }
}
