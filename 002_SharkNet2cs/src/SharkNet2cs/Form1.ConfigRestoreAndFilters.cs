/*
 * Form1 event handlers that connect the window's controls to the selected unit and to the saved
 * user settings. Most handlers first turn the selected unit number into a table row with
 * getUnitTableRow and then pass that row to _coordinator. _coordinator restores a configuration,
 * imports product names, restarts units and saves parameter sheets. The report filter handlers
 * store each change in Properties.Settings.Default and call updateReports(true). They skip all of
 * this while Init is set, so values loaded at startup are not written back. Other handlers
 * owner-draw the batch list, open X-ray images from a clicked position, keep the last valid
 * date/time picker values in their Tag, and build a diagnostics ZIP.
 */
using Ionic.Zip;
using Microsoft.Reporting.WinForms;
using Microsoft.Win32;
using RichTextBoxPrintCtrl;
using SharkNet2cs.Properties;
using SharkUnits;
using System;
using System.Data;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.IO.Ports;
using System.Net.Mail;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Text;
using System.Threading;
using System.Timers;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using System.Xml.Serialization;
using ZedGraph;

namespace SharkNet2cs
{
    partial class Form1
    {
        /// <summary>
        /// Opens the reject report page for the row selected in listView6. This happens only when
        /// the selected unit type is the X-ray database type; in any other case nothing changes.
        /// </summary>
        private void showRejectReportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                if (listView6.SelectedItems.Count > 0 && selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G20_G40_DATABASE)
                {
                    // Column 0 holds the reject ID. A value that is not numeric throws, and the
                    // catch below logs the error instead of switching tabs.
                    XrayRejectID = Convert.ToInt32(listView6.SelectedItems[0].SubItems[0].Text);

                    string strDate = listView6.SelectedItems[0].SubItems[1].Text;
                    string strTime = listView6.SelectedItems[0].SubItems[2].Text;
                    // Date (column 1) and time (column 2) are joined with a space and parsed with
                    // en-US rules, so the result does not depend on the machine's culture.
                    XrayRejectTime = DateTime.Parse(strDate + " " + strTime, CultureInfo.GetCultureInfo("en-US").DateTimeFormat);

                    // Column 4 holds the image name. It is resolved against
                    // selectedImageDirectory.
                    XrayRejectImage = TranslateXrayImageName(listView6.SelectedItems[0].SubItems[4].Text, selectedImageDirectory);

                    // Both counters start again at zero for the newly chosen reject.
                    XrayTotalCounter = 0;
                    XrayRejectCounter = 0;

                    tabControl1.SelectedTab = tabPage12;
                }
            }
            catch (Exception exc)
            {
                LogMessageToFile("showRejectReportToolStripMenuItem_CLick() : " + exc.Message);
            }
        }

        private void listView6_MouseClick(object sender, MouseEventArgs e)
        {
            // Records the time of each single click on listView6 in a field for use elsewhere.
            lastListView6Click = DateTime.Now;
        }

        /// <summary>
        /// Shows the product name stored for the chosen product number. A unit number of zero or
        /// less means no single unit is selected, so the text box keeps its old value.
        /// </summary>
        private void numericUpDownPNr_ValueChanged(object sender, EventArgs e)
        {
            int unitNr = getSelectedUnitNr();
            if (unitNr > 0)
            {
                int index = getUnitTableRow(unitNr);

                int prodNr = Convert.ToInt32(numericUpDownPNr.Value);

                String productName = _coordinator.GetProductName(index, prodNr);

                textBoxProdName.Text = productName;
            }
        }

        /// <summary>
        /// Asks the user for a CSV target and saves product statistics for the picker range. If
        /// bAllUnits is set, unit number 0 is passed in place of the selected unit.
        /// </summary>
        private void SelectAndSaveProductReport(bool bAllUnits)
        {
            int unitNr = bAllUnits ? 0 : getSelectedUnitNr();

            SaveFileDialog sfDialog = new SaveFileDialog();
            sfDialog.DefaultExt = "*.csv";
            sfDialog.Filter = "CSV Files (*.csv)|*.csv";
            // The default name has a time stamp to the second, for example PROD_ followed by
            // yyyyMMdd_HHmmss.
            sfDialog.FileName = "PROD_" + DateTime.Now.ToString("yyyyMMdd_HHmmss");
            // Starts in the auto-save folder only if it exists. Otherwise the dialog picks its own
            // start folder.
            if (Directory.Exists(Properties.Settings.Default.ProductAutoSavePath))
                sfDialog.InitialDirectory = Properties.Settings.Default.ProductAutoSavePath;

            if (sfDialog.ShowDialog() == DialogResult.OK && sfDialog.FileName.Length > 0)
            {
                // Takes the day from the date picker and the hour, minute and second from the
                // separate time picker. Milliseconds are dropped. The end value is built the same
                // way.
                DateTime dtStart = new DateTime(datePickerStart.Value.Year, datePickerStart.Value.Month, datePickerStart.Value.Day, timePickerStart.Value.Hour, timePickerStart.Value.Minute, timePickerStart.Value.Second);
                DateTime dtEnd = new DateTime(datePickerEnd.Value.Year, datePickerEnd.Value.Month, datePickerEnd.Value.Day, timePickerEnd.Value.Hour, timePickerEnd.Value.Minute, timePickerEnd.Value.Second);

                SaveProductStatistics(unitNr, dtStart, dtEnd, sfDialog.FileName);
            }
        }

        /// <summary>
        /// Restores a saved .s2c configuration to the selected unit. It checks, in order, the file
        /// size, the CRC16 over the data, and the unit's unique ID. Then it shows the backup
        /// details and starts the transfer.
        /// </summary>
        private void button13_Click(object sender, EventArgs e)
        {
            try
            {
                int unitNr = getSelectedUnitNr();
                if (unitNr <= 0)
                    return;

                int index = getUnitTableRow(unitNr);

                // The user must confirm the overwrite warning before any file is read.
                if (MessageBox.Show(Resources.WarningRestoreConfiguration, Resources.Warning, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) != DialogResult.OK)
                    return;

                OpenFileDialog openFileDialog = new OpenFileDialog();
                openFileDialog.Filter = "SHARK 2 Configuration Files (*.s2c)|*.s2c";
                openFileDialog.Multiselect = false;

                if (openFileDialog.ShowDialog() == DialogResult.OK)
                {
                    using (FileStream fs = new FileStream(openFileDialog.FileName, FileMode.Open))
                    {
                        long fileLen = fs.Length;

                        // 33,792 Int32 values (135,168 bytes), a 2-byte checksum and an 8-byte
                        // tick count add up to the 135,178-byte lower bound. The next 502 bytes
                        // allow room for the length-prefixed comment string.
                        if (fileLen >= 135178 && fileLen <= 135680)
                        {
                            using (BinaryReader reader = new BinaryReader(fs))
                            {
                                int[] configData = new int[33792];
                                ushort checksum;

                                // The data block is read first because the checksum that follows
                                // covers only these integers.
                                for (int i = 0; i < 33792; i++)
                                {
                                    configData[i] = reader.ReadInt32();
                                }
                                UInt16 fileChecksum = reader.ReadUInt16();

                                Crc16 cRC16 = new Crc16();
                                // The checksum is computed again over the integers read from the
                                // file and compared with the stored value. Nothing after the data
                                // block is read unless they match.
                                checksum = cRC16.ComputeChecksum(configData);

                                if (fileChecksum != checksum)
                                {
                                    MessageBox.Show(Resources.ConfigurationFileCorrupted, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    return;
                                }

                                // The backup time is stored as DateTime ticks.
                                DateTime dt = new DateTime(reader.ReadInt64());
                                String comment = reader.ReadString();
                                long UID = _coordinator.GetUniqueID(index);

                                // The unit ID is kept in two words: element 32779 holds the high
                                // 32 bits and element 32780 the low 32 bits. Each word is cast to
                                // UInt32 first so a negative int is not sign-extended. Example:
                                // high 1, low -1 gives 0x00000001FFFFFFFF.
                                long fileUID = ((UInt32)configData[32779]);
                                fileUID = (fileUID << 32) | (UInt32)configData[32780];

                                // A file from a different unit can still be restored, but only if
                                // the user answers Yes to the mismatch warning.
                                if (UID != fileUID && MessageBox.Show(Resources.ConfigurationFileMismatch, Resources.Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) != DialogResult.Yes)
                                {
                                    return;
                                }

                                // The file's ID is shown as 16 hex digits together with the
                                // comment and the backup time. The transfer starts only if the
                                // user clicks OK.
                                BackupDisplayForm bdForm = new BackupDisplayForm(comment, dt.ToString(), fileUID.ToString("X16"));
                                if (bdForm.ShowDialog() == DialogResult.OK)
                                {
                                    // StartConfigWrite receives the verified checksum with the
                                    // data. If it returns false, the user sees a message and no
                                    // progress dialog opens.
                                    if (_coordinator.StartConfigWrite(index, configData, checksum))
                                    {
                                        // displays transfer progress dialog
                                        ParameterRestoreForm prForm = new ParameterRestoreForm(this, index);
                                        prForm.ShowDialog();
                                    }
                                    else
                                    {
                                        MessageBox.Show(Resources.TransferCouldNotBeStarted, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    }
                                }
                            }
                        }
                        else
                            MessageBox.Show(Resources.ConfigurationFileCorrupted, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
            }
            catch (Exception exc)
            {
                // Any failure from the dialogs, file access or reading (for example end of stream)
                // is shown to the user as a message.
                MessageBox.Show(exc.Message, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void button6_Click_1(object sender, EventArgs e)
        {
        }

        private void listView6_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            // A double-click on listView6 always switches to tabPage14, whatever row is under the
            // mouse.
            tabControl1.SelectedTab = tabPage14;
        }

        private void panel3_MouseDoubleClick(object sender, MouseEventArgs e)
        {

        }

        private void label7_Click(object sender, EventArgs e)
        {

        }

        private void listView6_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Opens the X-ray image taken closest to the double-clicked point in pictureBox5. The
        /// click is scaled from control pixels into the 1648 by 928 space used by the PositionXImg
        /// and PositionYImg columns.
        /// </summary>
        private void pictureBox5_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            try
            {
                int x = e.X;    // 0 .. img width
                int y = e.Y;    // 0 .. img height

                int w = pictureBox5.Width;
                int h = pictureBox5.Height;

                // The scaling assumes the image fills the whole control. Example: a click at x =
                // 412 in an 824-pixel-wide box becomes 412 * 1648 / 824 = 824.
                int x1 = x * 1648 / w;
                int y1 = y * 928 / h;

                int minDelta = int.MaxValue;
                DataRow closestRow = posTableWide.NewRow();

                foreach (DataRow row in posTableWide.Rows)
                {
                    // Distance is the Manhattan distance, |dx| + |dy|. The first row with the
                    // smallest distance wins.
                    int delta = Math.Abs(x1 - Convert.ToInt32(row["PositionXImg"])) + Math.Abs(y1 - Convert.ToInt32(row["PositionYImg"]));
                    if (delta < minDelta)
                    {
                        minDelta = delta;
                        closestRow = row;
                    }
                }
                // A point counts as a match only if its distance is less than 48 units. Otherwise
                // the double-click does nothing.
                if (minDelta < 48)
                {
                    // The file path is the row's ImagePath and ImageName joined with a backslash.
                    // The title shows the position in millimetres.
                    string imageFilename = closestRow["ImagePath"].ToString() + "\\" + closestRow["ImageName"].ToString();
                    xrayImgForm.SetTitle("X: " + closestRow["PositionXmm"] + " mm, " + "Y: " + closestRow["PositionYmm"] + "mm (" + closestRow["ImageName"].ToString() + ")");
                    if (!xrayImgForm.SetImage(imageFilename))
                        MessageBox.Show("Xray image not found.", Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    else
                    {
                        // The image form is shown only after SetImage succeeds. If it fails, a
                        // warning appears instead.
                        xrayImgForm.Show();
                        xrayImgForm.Focus();
                    }
                }
            }
            catch
            {
            }
        }

        private void reportViewerCombiTU_RenderingBegin(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // reportUpdateInProgress stays true from the start of rendering until
            // RenderingComplete clears it.
            reportUpdateInProgress = true;
        }

        private void reportViewerCombiTU_RenderingComplete(object sender, RenderingCompleteEventArgs e)
        {
            reportUpdateInProgress = false;
        }

        /// <summary>
        /// Reads a CSV file into a DataTable. Column names come from the trimmed fields of the
        /// first line. An empty file returns a table with no columns.
        /// </summary>
        private DataTable GetDataTableFromCSV(string path, char seperator)
        {
            DataTable csvDTable = new DataTable();
            string[] csvline = new string[3];
            using (StreamReader sr = new StreamReader(new FileStream(path, FileMode.Open), System.Text.Encoding.Default))
            {
                string headerLine = sr.ReadLine();
                if (headerLine == null)
                    return csvDTable;
                csvline = headerLine.Split(seperator);
                foreach (String item in csvline)
                {
                    csvDTable.Columns.Add(item.Trim());
                }
                csvDTable.NewRow();

                // Only lines that split into exactly two fields are kept. A name that contains the
                // separator gives three fields, so that line is dropped.
                while (sr.Peek() > -1)
                {
                    csvline = sr.ReadLine().Split(seperator);
                    if (csvline.Length == 2)
                    {
                        // Cleans up the name. Example: "Sausage Roll Large" in quotes has its
                        // quotes turned into spaces, is trimmed to 18 characters, cut to "Sausage
                        // Roll", and stored as "SAUSAGE ROLL".
                        csvline[1] = csvline[1].Replace('"', ' ');
                        csvline[1] = csvline[1].Trim();
                        if (csvline[1].Length > 12)    // product name: up to 12 chars
                            csvline[1] = csvline[1].Substring(0, 12);
                        csvline[1] = csvline[1].ToUpper();
                        csvDTable.Rows.Add(csvline);
                    }
                }
            }
            return csvDTable;
        }

        /// <summary>
        /// Imports product names for the selected unit from a two-column CSV file (number, name).
        /// It shows a short preview and then passes the table to _coordinator.
        /// </summary>
        private void presetProductNamesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            int unitNr = getSelectedUnitNr();
            if (unitNr > 0)
            {
                int index = getUnitTableRow(unitNr);
                String fileName = String.Empty;
                OpenFileDialog dlg = new OpenFileDialog();
                dlg.Filter = "csv file (*.csv)|*.csv";
                dlg.RestoreDirectory = true;
                // The dialog starts in the folder named by the SHARKNET2_LIGHT_DIRECTORY
                // environment variable.
                dlg.InitialDirectory = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY");
                dlg.Multiselect = false;
                if (dlg.ShowDialog() == DialogResult.OK)
                {
                    fileName = dlg.FileName;

                    DataTable dataTable = GetDataTableFromCSV(fileName, ',');

                    // The whole table is sent only if it has data rows and exactly two columns.
                    // The column count comes from the header line.
                    if (dataTable.Rows.Count > 0 && dataTable.Columns.Count == 2)
                    {
                        string s = "";
                        int c = 0;
                        foreach (DataRow row in dataTable.Rows)
                        {
                            // The counter limits only the preview text in the message box to
                            // 10 rows. The whole table is still passed
                            // to startProductNameUpdate.
                            if (++c > 10)
                                break;

                            s += row[0].ToString() + " : " + row[1].ToString() + "\r\n";
                        }
                        // With 11 or more rows, c reaches 11 before the break, so "..." is added.
                        // With exactly 10 rows, c stops at 10 and nothing is added.
                        if (c > 10)
                            s += "...";

                        MessageBox.Show("CSV file successfully read:" + "\r\n" + s);
                        _coordinator.startProductNameUpdate(index, dataTable);
                    }
                    else
                        MessageBox.Show("The CSV file must contain two columns (product number, product name)\r\n" +
                                         " and entries must be seperated by commas.");
                }
            }
        }

        /// <summary>
        /// Restarts the selected unit, or every unit when unit number 0 is selected. The restart
        /// happens only after the password dialog returns OK and reports a valid password.
        /// </summary>
        private void resetSHARK2ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            int unitNr = getSelectedUnitNr();

            using (PasswordDialog dlg = new PasswordDialog(this, 4, unitNr))
            {
                if (dlg.ShowDialog() == DialogResult.OK)
                {
                    if (dlg.pwdValidated)
                    {
                        if (unitNr.Equals(0))
                        {
                            _coordinator.RestartAllUnits();
                        }
                        else
                        {
                            int index = getUnitTableRow(unitNr);

                            _coordinator.RestartUnit(index);
                        }
                    }
                    else
                        MessageBox.Show(Resources.InvalidPassword, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
        }

        /// <summary>
        /// Gives the current Windows user Modify rights that subfolders and files inherit. With
        /// InheritOnly the rule applies to child objects and not to the directory itself.
        /// </summary>
        private void SetDirectoryPermission(string DirectoryName)
        {            
            DirectoryInfo dInfo = new DirectoryInfo(DirectoryName);
            DirectorySecurity dSecurity = dInfo.GetAccessControl();
            dSecurity.AddAccessRule(new FileSystemAccessRule(GetUserAccountName(AccountType.User),
                                                             FileSystemRights.Modify,
                                                             InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit,
                                                             PropagationFlags.InheritOnly, AccessControlType.Allow));

            dInfo.SetAccessControl(dSecurity);
        }
        /// <summary>
        /// USE THE SAME NAME BETWEEN AccountType AND WELL KNOWN SID TYPE
        /// </summary>
        private enum AccountType
        {
            /// <summary>
            /// Each member has the value of the WellKnownSidType entry of the same name. Entries
            /// that .NET Framework 4.8 lacks are written as plain numbers.
            /// </summary>
            Administrator = (int)WellKnownSidType.AccountAdministratorSid,
            Administrators = (int)WellKnownSidType.BuiltinAdministratorsSid,
            Anonymous = (int)WellKnownSidType.AnonymousSid,
            AuthenticatedUser = (int)WellKnownSidType.AuthenticatedUserSid,
            CertificateServicesDCOMAccess = 78, // WellKnownSidType.WinBuiltinCertSvcDComAccessGroup, not in net48
            CreatorGroup = (int)WellKnownSidType.CreatorGroupSid,
            CreatorGroupServer = (int)WellKnownSidType.CreatorGroupServerSid,
            CreatorOwner = (int)WellKnownSidType.CreatorOwnerSid,
            CreatorOwnerServer = (int)WellKnownSidType.CreatorOwnerServerSid,
            DialUp = (int)WellKnownSidType.DialupSid,
            DigestAuthentication = (int)WellKnownSidType.DigestAuthenticationSid,
            EnterpriseDomainControllers = (int)WellKnownSidType.EnterpriseControllersSid,
            EveryOne = (int)WellKnownSidType.WorldSid,
            Guest = (int)WellKnownSidType.AccountGuestSid,
            IisIUsrGroup = 62, // WellKnownSidType.WinBuiltinIUsersSid, not in net48
            Interactive = (int)WellKnownSidType.InteractiveSid,
            LocalService = (int)WellKnownSidType.LocalServiceSid,
            LocalSystem = (int)WellKnownSidType.LocalSystemSid,
            NetworkService = (int)WellKnownSidType.NetworkServiceSid,
            Network = (int)WellKnownSidType.NetworkSid,
            NtlmAuthentication = (int)WellKnownSidType.NtlmAuthenticationSid,
            Null = (int)WellKnownSidType.NullSid,
            Owner = 71, // WellKnownSidType.WinCreatorOwnerRightsSid, not in net48
            PerformanceLoggingUsers = (int)WellKnownSidType.BuiltinPerformanceLoggingUsersSid,
            PerformanceMonitoringUsers = (int)WellKnownSidType.BuiltinPerformanceMonitoringUsersSid,
            Proxy = (int)WellKnownSidType.ProxySid,
            RemoteDesktop = (int)WellKnownSidType.BuiltinRemoteDesktopUsersSid,
            Replicator = (int)WellKnownSidType.BuiltinReplicatorSid,
            RestrictedCode = (int)WellKnownSidType.RestrictedCodeSid,
            SChannelAuthentication = (int)WellKnownSidType.SChannelAuthenticationSid,
            Self = (int)WellKnownSidType.SelfSid,
            Service = (int)WellKnownSidType.ServiceSid,
            SystemLogOrAnalyticsUsers = 76, // WellKnownSidType.WinBuiltinEventLogReadersGroup, not in net48
            Terminal = (int)WellKnownSidType.TerminalServerSid,
            This_Organization = (int)WellKnownSidType.ThisOrganizationSid,
            Users = (int)WellKnownSidType.BuiltinUsersSid,
            /// <summary>
            /// User is not a WellKnownSidType value. GetUserAccountName maps it to the identity the
            /// process runs under.
            /// </summary>
            User = 99
        }

        /// <summary>
        /// Turns an AccountType into an account name. Only EveryOne (through the world SID) and
        /// User (the current Windows identity) give a name. Every other type, and any exception,
        /// gives an empty string.
        /// </summary>
        private string GetUserAccountName(AccountType accountType)
        {
            try
            {
                switch (accountType)
                {
                    case AccountType.EveryOne:
                        return new SecurityIdentifier(WellKnownSidType.WorldSid, null).Translate(typeof(NTAccount)).Value;

                    case AccountType.User:
                        return WindowsIdentity.GetCurrent().Name;

                    default:
                        return "";
                };
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// Refreshes the batch report, but only while the batch tab is open.
        /// </summary>
        private void button14_Click_1(object sender, EventArgs e)
        {
            if (tabControlCW.SelectedTab == tabPageBatches)
            {
                // Unchecking hold fires checkBoxDisplayHold_CheckedChanged if the box was checked,
                // and that refreshes the CW display before the report is built.
                checkBoxDisplayHold.Checked = false;

                UpdateBatchReport(richTextBoxBatch, cWDataSet, getSelectedUnitNr(), false);
            }
        }

        private void pictureBox2_Click(object sender, EventArgs e)
        {

        }

        private void buttonSaveWeights_Click(object sender, EventArgs e)
        {

        }

        private void button15_Click(object sender, EventArgs e)
        {
            
        }

        /// <summary>
        /// Turns the metal report product filter on or off. The number box is enabled only while
        /// the filter is on. The choice is saved and the reports are rebuilt.
        /// </summary>
        private void checkBoxFilterMetalProduct_CheckedChanged(object sender, EventArgs e)
        {
            if (!Init)
            {
                numericUpDownFilterMetalProduct.Enabled = checkBoxFilterMetalProduct.Checked;
                Properties.Settings.Default.FilterMetalProductEnabled = checkBoxFilterMetalProduct.Checked;
                Properties.Settings.Default.Save();

                updateReports(true);
            }
        }

        private void numericUpDownFilterMetalProduct_ValueChanged(object sender, EventArgs e)
        {
            if (!Init)
            {
                try
                {
                    // The print buttons stay off while the reports are rebuilt. The finally block
                    // turns them back on from the viewer's CanPrint state, even if updateReports
                    // throws.
                    button1.Enabled = false;
                    button2.Enabled = false;

                    Properties.Settings.Default.FilterMetalProductNr = Convert.ToInt32(numericUpDownFilterMetalProduct.Value);
                    Properties.Settings.Default.Save();

                    updateReports(true);
                }
                finally
                {
                    button1.Enabled = metalReportViewer.CurrentStatus.CanPrint;
                    button2.Enabled = metalReportViewer.CurrentStatus.CanPrint;
                }
            }
        }

        private void checkBoxDisplayHold_CheckedChanged(object sender, EventArgs e)
        {
            // Only unchecking triggers a refresh. Checking hold just stops the refreshes that
            // UpdateCWDisplay would otherwise apply.
            if (!checkBoxDisplayHold.Checked)
            {
                UpdateCWDisplay(true);
            }
        }

        private void button15_Click_1(object sender, EventArgs e)
        {
        }

        private void EventsBindingSource_CurrentChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Clears all tooltips set on toolTipProduct when the mouse enters the list. The UI thread
        /// blocks for 100 ms before the tooltip is turned back on.
        /// </summary>
        private void listView3_MouseEnter(object sender, EventArgs e)
        {
            toolTipProduct.Active = false;
            toolTipProduct.RemoveAll();
            Thread.Sleep(100);
            toolTipProduct.Active = true;
        }

        private void listView2_MouseEnter(object sender, EventArgs e)
        {
            toolTipProduct.Active = false;
            toolTipProduct.RemoveAll();
            Thread.Sleep(100);
            toolTipProduct.Active = true;
        }

        private void richTextBoxBatch_TextChanged(object sender, EventArgs e)
        {

        }

        private void zedGraphControlCW2_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Stores the picker's value in its Tag whenever checkDateTimePickerValue accepts it.
        /// setDateTimePickerValidValue can then go back to the last accepted value.
        /// </summary>
        private void datePickerStart_Enter(object sender, EventArgs e)
        {
            bDateTimeAdjustOnce = false;
            if (checkDateTimePickerValue() && sender is DateTimePicker)
                (sender as DateTimePicker).Tag = (sender as DateTimePicker).Value;
        }

        private void tableLayoutPanel3_Paint(object sender, PaintEventArgs e)
        {

        }

        /// <summary>
        /// Puts each of the four pickers back to the DateTime kept in its Tag. A picker whose Tag
        /// has never been set keeps its current value.
        /// </summary>
        private void setDateTimePickerValidValue()
        {
            if (datePickerStart.Tag is DateTime)
            {
                datePickerStart.Value = (DateTime)datePickerStart.Tag;
            }
            if (timePickerStart.Tag is DateTime)
            {
                timePickerStart.Value = (DateTime)timePickerStart.Tag;
            }
            if (datePickerEnd.Tag is DateTime)
            {
                datePickerEnd.Value = (DateTime)datePickerEnd.Tag;
            }
            if (timePickerEnd.Tag is DateTime)
            {
                timePickerEnd.Value = (DateTime)timePickerEnd.Tag;
            }

            // Stops timerDateTimePicker after the values have been restored.
            timerDateTimePicker.Stop();
        }

        private void timerDateTimePicker_Tick(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Saves the value again when focus leaves the picker, so an edit accepted by
        /// checkDateTimePickerValue becomes the new fallback.
        /// </summary>
        private void datePickerStart_Leave(object sender, EventArgs e)
        {
            if (checkDateTimePickerValue() && sender is DateTimePicker)
                (sender as DateTimePicker).Tag = (sender as DateTimePicker).Value;
        }

        private void Form1_Paint(object sender, PaintEventArgs e)
        {

        }
        
        private void tableLayoutPanel17_Paint(object sender, PaintEventArgs e)
        {

        }

        private void listView5_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        private void listViewBatches_DoubleClick(object sender, EventArgs e)
        {
            // Index 2 is the third page of tabControlCW.
            tabControlCW.SelectedIndex = 2;
        }

        /// <summary>
        /// Owner-draw handler for batch rows. For a selected row it fills the highlight colour from
        /// the label's left edge rightward, so the area to the left of the label is not filled.
        /// Unselected rows use default drawing.
        /// </summary>
        private void listViewBatches_DrawItem(object sender, DrawListViewItemEventArgs e)
        {
            ListView senderList = (ListView)sender;

            // Draw the background for a sub-item if it is selected.
            if (e.Item.Selected)
            {
                Rectangle bounds = e.Bounds;
                int startX = e.Item.GetBounds(ItemBoundsPortion.Label).Left;

                // Draw the background for the sub-item.
                Rectangle headerBounds = new Rectangle(startX, bounds.Top, bounds.Width - startX, bounds.Height);
                e.Graphics.FillRectangle(SystemBrushes.Highlight, headerBounds);
            }
            else
            {
                e.DrawDefault = true;
            }
        }

        private void listViewBatches_Leave(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Draws the sub-item text of a selected row in the highlight text colour. It keeps a
        /// 3-pixel left inset and the column's alignment. Unselected rows use default drawing.
        /// </summary>
        private void listViewBatches_DrawSubItem(object sender, DrawListViewSubItemEventArgs e)
        {
            ListView senderList = (ListView)sender;

            // Draw the text for a selected item.
            if (e.Item.Selected)
            {
                Rectangle headerBounds = e.SubItem.Bounds;
                int textPadding = 3;
                // Draw the subitem text.
                Rectangle textBounds = new Rectangle(headerBounds.Left + textPadding, headerBounds.Top, headerBounds.Width - textPadding - 1, headerBounds.Height);            
                TextFormatFlags flags;
                string txt = e.SubItem.Text;
                // Right and Center alignment map to the matching TextFormatFlags. Any other
                // alignment uses the default left alignment.
                switch (senderList.Columns[e.ColumnIndex].TextAlign)
                {
                    case HorizontalAlignment.Right:
                        flags = TextFormatFlags.Right;
                        break;
                    case HorizontalAlignment.Center:
                        flags = TextFormatFlags.HorizontalCenter;
                        break;
                    default:
                        flags = TextFormatFlags.Default;
                        break;
                }
                TextRenderer.DrawText(e.Graphics, txt, senderList.Font,
                    textBounds, System.Drawing.SystemColors.HighlightText, flags | TextFormatFlags.SingleLine | TextFormatFlags.Default | TextFormatFlags.VerticalCenter | TextFormatFlags.WordEllipsis);
            }
            else
            {
                e.DrawDefault = true;
            }            
        }

        private void listViewBatches_DrawColumnHeader(object sender, DrawListViewColumnHeaderEventArgs e)
        {
            e.DrawDefault = true;
        }

        /// <summary>
        /// Runs only if bCWUpdateInProgress is clear. It refreshes the CW display for the new
        /// selection and writes timing figures to the console.
        /// </summary>
        private void listViewBatches_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!bCWUpdateInProgress)
            {
                Stopwatch stopWatch = new Stopwatch();
                stopWatch.Restart();
                UpdateCWDisplay(false);
                stopWatch.Stop();

                double elapsedSeconds = (double)stopWatch.ElapsedTicks / Stopwatch.Frequency;
                // Elapsed.Milliseconds is only the millisecond component, 0 to 999. elapsedSeconds holds the
                // full elapsed time in seconds.
                double elapsedMilliseconds = stopWatch.Elapsed.Milliseconds;
                Console.WriteLine("UpdateCWDisplay: " + elapsedSeconds.ToString() + " / " + elapsedMilliseconds.ToString());

                // user has selected a batch (not a "today" summary)?
                lastBatchSelectTime = DateTime.Now.AddHours(-24);
                ListView.SelectedListViewItemCollection listSelectedItems = listViewBatches.SelectedItems;
                if (listSelectedItems != null && listSelectedItems.Count > 0)
                {
                    if (listSelectedItems[0].Index != 0)
                        lastBatchSelectTime = DateTime.Now;

                    // The batch report is rebuilt only while the batch tab is visible.
                    if (tabControlCW.SelectedTab == tabPageBatches)
                    {
                        Stopwatch stopWatch2 = new Stopwatch();
                        stopWatch2.Restart();
                        UpdateBatchReport(richTextBoxBatch, cWDataSet, getSelectedUnitNr(), false);
                        stopWatch2.Stop();

                        double elapsedSeconds2 = (double)stopWatch2.ElapsedTicks / Stopwatch.Frequency;
                        double elapsedMilliseconds2 = stopWatch2.Elapsed.Milliseconds;
                        Console.WriteLine("UpdateBatchReport: " + elapsedSeconds2.ToString() + " / " + elapsedMilliseconds2.ToString());
                    }
                }
            } // !bCWUpdateInProgress
        }

        private void metalReportViewer_StatusChanged(object sender, EventArgs e)
        {
            // The metal report print buttons are usable only while the viewer can print.
            button1.Enabled = metalReportViewer.CurrentStatus.CanPrint;
            button2.Enabled = metalReportViewer.CurrentStatus.CanPrint;
        }

        private void eventReportViewer_StatusChanged(object sender, EventArgs e)
        {
            // Same rule for the event report viewer's print buttons.
            button10.Enabled = eventReportViewer.CurrentStatus.CanPrint;
            button9.Enabled = eventReportViewer.CurrentStatus.CanPrint;
        }

        private void label13_Click(object sender, EventArgs e)
        {

        }

        private void dataGridViewCW_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {

        }

        private void checkBoxLoggingInFile_CheckedChanged(object sender, EventArgs e)
        {
            // This setting is saved straight away, without the Init check the filter handlers use.
            Properties.Settings.Default.LoggingInFile = checkBoxLoggingInFile.Checked;
            Properties.Settings.Default.Save();
        }

        private void sizeInfoToolStripMenuItem_Click(object sender, EventArgs e)
        {
            FreeSpaceDlg dlg = new FreeSpaceDlg(this);
            // Free space is measured before the dialog is shown.
            dlg.CheckSpace();
            dlg.ShowDialog();
        }

        private void timerDBCheck_Tick(object sender, EventArgs e)
        {
        }

        private void databaseToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        private void Form1_FormClosed(object sender, FormClosedEventArgs e)
        {
            // The try block makes sure a failure in EnableStandby is logged and does not stop the
            // form from closing.
            try { EnableStandby(); } catch (Exception ex) { LogMessageToFile("EnableStandby() : " + ex.Message); }
        }

        private void timerMemoryLog_Tick(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Logge Meldung in Logdatei.
        /// </summary>
        [SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic", Justification = "Compliance with other source files")]
        private static void LogMemoryToFile(string msg)
        {
            // The path is made by plain string joining, so the environment variable's value must
            // end with a path separator.
            string path = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "Logs";
            try
            {
                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }
                using (StreamWriter w = new StreamWriter(path + "\\log_memory.txt", true, System.Text.Encoding.Default))
                {
                    // Adds hundredths of a second to the culture's long time pattern. Example:
                    // "HH:mm:ss" becomes "HH:mm:ss.ff", which prints "14:03:07.42". The message is
                    // written right after the time stamp, with nothing between them.
                    string timePattern = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");

                    w.WriteLine(DateTime.Now.ToString("yyyy-MM-dd " + timePattern) + msg);
                }
            }
            catch { }
        }

        private void contextMenuStripProducts_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
        }

        private void pictureBox1_MouseClick(object sender, MouseEventArgs e)
        {

        }

        /// <summary>
        /// Saves the parameter sheets of all units whose sheet is ready.
        /// </summary>
        private void timerParamSheet_Tick(object sender, EventArgs e)
        {
            // Checks each device in SNETDevices on every tick. Each device's unit number is turned
            // into its row in the unit table.
            for (int i = 0, nDevice = SNETDevices.Count; i < nDevice; i++)
            {
                int unitNr = SNETDevices[i].UnitNr;
                int index = getUnitTableRow(unitNr);
                if (_coordinator.ParameterSheetReady(index))
                {
                    // The times, device number and project number are read before the ready flag
                    // is reset.
                    DateTime startTime = _coordinator.ParameterSheetStartDateTime(index);
                    DateTime endTime = _coordinator.ParameterSheetEndDateTime(index);
                    string devNumber = _coordinator.ParameterSheetDeviceNo(index);
                    string projNumber = _coordinator.ParameterSheetProjectNo(index);

                    // The ready flag is reset before saving, so the next tick does not pick up the
                    // same sheet again. SetParameterSheetSaved is called only after
                    // SaveParameterSheet returns.
                    _coordinator.ResetParameterSheetReady(index);
                    SaveParameterSheet(devNumber, projNumber, -1, unitNr, startTime, endTime);

                    _coordinator.SetParameterSheetSaved(index);
                    // The sheet was rendered through paraReportViewer: show the selected unit's sheet there again.
                    if (tabControl1.SelectedTab == tabPage4)
                        updateReports(false);
                }
            }
        }

        /// <summary>
        /// Packs every .csv file in the DiagnosticsData folder into a time-stamped ZIP in that same
        /// folder. Only a Yes answer goes ahead; No and Cancel do nothing.
        /// </summary>
        private void createZIPToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                if (MessageBox.Show(Resources.CreateDiagnosticsZip, Resources.ApplicationCaption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    string logPath = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "DiagnosticsData";
                    string pathToZip = logPath + "\\DIAG_DATA_" + DateTime.Now.ToString("yyyyMMdd_HHmmss") + ".zip";

                    if (!Directory.Exists(logPath))
                        Directory.CreateDirectory(logPath);

                    string[] files;
                    // Only *.csv files are collected, so earlier ZIP files in the folder are not
                    // packed again. An empty folder gives an empty archive.
                    files = Directory.GetFiles(logPath, "*.csv");

                    using (ZipFile zip = new ZipFile())
                    {
                        foreach (string fileName in files)
                        {
                            zip.AddFile(fileName);
                        }
                        zip.Save(pathToZip);
                    }
                }
            }
            catch (Exception err)
            {
                // Errors from creating the folder, adding files or saving the archive are shown to
                // the user.
                MessageBox.Show(err.Message, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        static bool PowerAvailabilityRequestsSupported()
        {
            // Returns true when kernel32.dll exports PowerSetRequest, which tells whether power
            // availability requests can be used.
            return (GetProcAddress(LoadLibrary("kernel32.dll"), "PowerSetRequest") != IntPtr.Zero);
        }

        private void tableLayoutPanel20_Paint(object sender, PaintEventArgs e)
        {

        }

        private void timerReportTask_Tick(object sender, EventArgs e)
        {

        }

        private void reportWizardToolStripMenuItem_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Saves the statistics product number and rebuilds the reports. LastSelectedTabPageName is
        /// cleared first.
        /// </summary>
        private void numericUpDownStatisticsProdFilter_ValueChanged(object sender, EventArgs e)
        {
            if (!Init)
            {
                Properties.Settings.Default.FilterStatisticsProductNr = Convert.ToInt32(numericUpDownStatisticsProdFilter.Value);
                Settings.Default.Save();

                LastSelectedTabPageName = String.Empty;
                updateReports(true);
            }
        }

        private void checkBoxStatisticsProdFilter_CheckedChanged(object sender, EventArgs e)
        {
            if (!Init)
            {
                // The number box follows the checkbox. The enabled state, like the number, is
                // saved before the reports are rebuilt.
                numericUpDownStatisticsProdFilter.Enabled = checkBoxStatisticsProdFilter.Checked;
                Properties.Settings.Default.FilterStatisticsProductEnabled = checkBoxStatisticsProdFilter.Checked;
                Properties.Settings.Default.Save();

                LastSelectedTabPageName = String.Empty;
                updateReports(true);
            }
        }

        private void dateTimePickerStatisticsProdFilter_ValueChanged(object sender, EventArgs e)
        {
            if (!Init)
            {
                // The statistics filter date and time come from two separate pickers and are saved
                // as two separate settings.
                Properties.Settings.Default.FilterStatisticsDate = dateTimePickerStatisticsProdFilter.Value;
                Properties.Settings.Default.Save();

                LastSelectedTabPageName = String.Empty;
                updateReports(true);
            }
        }

        private void dateTimePickerStatisticsProdFilterTime_ValueChanged(object sender, EventArgs e)
        {
            if (!Init)
            {
                Properties.Settings.Default.FilterStatisticsTime = dateTimePickerStatisticsProdFilterTime.Value;
                Properties.Settings.Default.Save();

                LastSelectedTabPageName = String.Empty;
                updateReports(true);
            }
        }

        private void tableLayoutPanel25_Paint(object sender, PaintEventArgs e)
        {

        }

        /// <summary>
        /// Saves the event report product number. The event print buttons are off during the
        /// rebuild and afterwards follow the viewer's CanPrint state.
        /// </summary>
        private void numericUpDown3_ValueChanged_1(object sender, EventArgs e)
        {
            if (!Init)
            {
                try
                {
                    button9.Enabled = false;
                    button10.Enabled = false;

                    Properties.Settings.Default.FilterUnitEventsProductNr = Convert.ToInt32(numericUpDown3.Value);
                    Properties.Settings.Default.Save();

                    updateReports(true);
                }
                finally
                {
                    button9.Enabled = eventReportViewer.CurrentStatus.CanPrint;
                    button10.Enabled = eventReportViewer.CurrentStatus.CanPrint;
                }
            }
        }

        private void checkBox3_CheckedChanged(object sender, EventArgs e)
        {
            if (!Init)
            {
                // Enables the event product number box only while its filter is on, saves the
                // choice and rebuilds the reports.
                numericUpDown3.Enabled = checkBox3.Checked;
                Properties.Settings.Default.FilterUnitEventsProductEnabled = checkBox3.Checked;
                Properties.Settings.Default.Save();

                updateReports(true);
            }
        }

        private void numericUpDownIFSProdFilter_ValueChanged(object sender, EventArgs e)
        {
            if (!Init)
            {
                // Saves the IFS product number and rebuilds the reports. Unlike the metal and
                // event filters, no print buttons are touched here.
                Properties.Settings.Default.FilterIFSProductNr = Convert.ToInt32(numericUpDownIFSProdFilter.Value);
                Properties.Settings.Default.Save();

                updateReports(true);
            }
        }

        private void checkBoxIFSProdFilter_CheckedChanged(object sender, EventArgs e)
        {
            if (!Init)
            {
                // Enables the IFS product number box only while its filter is on, saves the choice
                // and rebuilds the reports.
                numericUpDownIFSProdFilter.Enabled = checkBoxIFSProdFilter.Checked;
                Properties.Settings.Default.FilterIFSProductEnabled = checkBoxIFSProdFilter.Checked;
                Properties.Settings.Default.Save();

                updateReports(true);
            }
        }
    }
}
