/*
 * Turns a unit's configuration and product tables into numbered parameter entries and keeps the
 * unit's counters current. ProcessConfigXray compares the first config row with the held snapshot.
 * When a non-counter value differs, or a products update is pending, it writes an update entry
 * followed by parameter entries. The unit configuration given to the constructor receives
 * counters, log lines and exception text. GetDataTable is the query helper and returns null on
 * failure.
 */
using System;
using System.Data;
using System.Data.SqlTypes;
using System.Data.SqlClient;
using SharkNet2cs;

namespace XrayInterface {
	class XrayCheyney 
    {
	    private int xrayLastWatchdog = -1, xrayWDTriggers = 0;
      private DateTime xrayLastConfigUpdate = new DateTime(0);
      private DateTime xrayLastProductsUpdate = new DateTime(0);
		  int insertSetID;
      private bool bConfigUpdatePending = false;
      private bool bProductsUpdatePending = false;
      private int lastRejectID = -1;
      private int lastLogID = -1;
      System.Data.DataTable dtParam;
		  System.Data.DataTable dtRejects;
	    System.Data.DataTable dtLastConfig, dtLastProducts;
      System.Data.DataTable dtLog;
      private SharkUnits.UnitConfiguration _uc;

      public XrayCheyney(SharkUnits.UnitConfiguration uc)
      {
         _uc = uc;
      }
      /// <summary>
      /// Codes 1, 3 and 4 have their own resource strings; every other code, including 0 and 2,
      /// reads as contaminated.
      /// </summary>
      public static string GetRejectTypeString(int rejType)
      {
         switch (rejType)
         {
            case 1: return (SharkNet2cs.Properties.Resources.XrayMassUnder);
            case 3: return (SharkNet2cs.Properties.Resources.XrayFormCheck);
            case 4: return (SharkNet2cs.Properties.Resources.XrayMassOver);
            default: return (SharkNet2cs.Properties.Resources.XrayContaminated);
         }
      }
		  public void CheckDatabases()
			{
			  return;
			}
      private void FillProductParam(SqlConnection thisConnection)
      {
         return;
      }

      private void FillRejectLog(SqlConnection thisConnection, int rejID)
      {
         return;
      }
      private void FillLog(SqlConnection thisConnection, int logID)
      {
         return;
      }
	    private Boolean CheckForConfigUpdate(SqlConnection thisConnection)
      {
         return true;//no call to server issued
      }

      private Boolean CheckForProductsUpdate(SqlConnection thisConnection)
      {
         return true;//no call to server issued
      }


      /// <summary>
      /// Only row 0 of dtConfig is read, so it needs at least one row; when entries are written,
      /// dtProducts and dtParam must be non-null. A null dtConfig returns false and leaves the
      /// counters untouched.
      /// </summary>
      private Boolean ProcessConfigXray(SqlConnection thisConnection, System.Data.DataTable dtConfig, System.Data.DataTable dtProducts) {
		    Boolean bUpdate = false;

			  string strProductFile = "";

         try
         {
            if (dtConfig != null)
            {
               if (dtLastConfig != null)
               {
                  // Columns whose caption starts with Count are skipped, so counter changes alone
                  // never count as a config change; values are compared as strings, and the first
                  // difference ends the scan.
                  for (int i = 0; i < dtConfig.Columns.Count; i++)
                  {
                     if (!dtConfig.Columns[i].Caption.StartsWith("Count"))
                     {
                        if (dtConfig.Rows[0][i].ToString() != dtLastConfig.Rows[0][i].ToString())
                        {
                           bUpdate = true;
                           break;
                        }
                     }
                  }
               }
               else bUpdate = true;

               // A pending products update forces the entries out even when the config is
               // unchanged, but bUpdate, and so the return value, stays false in that case.
               if (bUpdate || bProductsUpdatePending)
               {
                  AddUpdateEntry();
                  for (int i = 0; i < dtConfig.Columns.Count; i++)
                  {
                     string strParaName = dtConfig.Columns[i].Caption;
                     string strParaValue = dtConfig.Rows[0][i].ToString();
                     if (strParaValue.Length > 0)
                     {
                        AddParameterEntry(i, strParaName, strParaValue);
                     }
                     if (strParaName == "ProductFile")
                        strProductFile = strParaValue;
                  }
                  DataRow productRow = null;
                  // The product row is the first one whose Product Name equals the ProductFile
                  // value; with no match, no product parameters are added.
                  foreach (DataRow dr in dtProducts.Rows)
                  {
                     if (dr["Product Name"].ToString() == strProductFile)
                     {
                        productRow = dr;
                        break;
                     }
                  }

                  if (productRow != null)
                  {
                     for (int i = 0; i < 3; i++)
                     {
                        string strParaName = dtProducts.Columns[i].Caption;
                        string strParaValue = productRow[i].ToString();
                        if (strParaValue.Length > 0)
                        {
                           // The first three product columns take numbers 1024 to 1026, above the
                           // config column range.
                           AddParameterEntry(i + 1024, strParaName, strParaValue);
                        }
                     }
                     for (int i = 0; i < dtParam.Rows.Count; i++)
                     {
                        string strParaName = dtParam.Rows[i]["ParamName"].ToString();
                        int AlNr = Convert.ToInt32(dtParam.Rows[i]["Alevel"]);
                        // Each dtParam row names a column Al{n} of the product row, and row i is
                        // numbered 1027 + i; for example, row 0 with Alevel 5 reads column Al5 as
                        // parameter 1027.
                        string strAlevelColumn = string.Format("Al{0}", AlNr);
                        string strParaValue = productRow[strAlevelColumn].ToString();
                        // Alevel 7 is decoded into tags in the fixed order DE, CO, 2D, SP, BF; for
                        // example, flags 0x83 sets bits 0x01, 0x80 and 0x02, giving DE,2D,BF, and
                        // 0 gives N/A. A non-numeric value makes Convert.ToInt32 throw.
                        if (AlNr == 7)//bit-mapped flags
                        {
                           int flags = Convert.ToInt32(strParaValue);
                           strParaValue = "";
                           if ((flags & 0x01) != 0)
                              strParaValue += "DE,";
                           if ((flags & 0x10) != 0)
                              strParaValue += "CO,";
                           if ((flags & 0x0080) != 0)
                              strParaValue += "2D,";
                           if ((flags & 0x04) != 0)
                              strParaValue += "SP,";
                           if ((flags & 0x02) != 0)
                              strParaValue += "BF,";
                           if (strParaValue.Length > 0)
                              strParaValue = strParaValue.Remove(strParaValue.Length - 1);
                           else
                              strParaValue = "N/A";
                        }
                        AddParameterEntry(i + 1027, strParaName, strParaValue);
                     }
                  }
               }
                  // The counters are copied on every call with a non-null dtConfig, whether or not
                  // anything changed: Count3 goes into metal_counter and Count1 into
                  // total_counter.
                  _uc.metal_counter = Convert.ToInt32(dtConfig.Rows[0]["Count3"]);
                  _uc.total_counter = Convert.ToInt32(dtConfig.Rows[0]["Count1"]);


		    }
            }
            catch (Exception ex)
            {
               Global.LogExceptionToFile(Global.GetExceptionString(ex), _uc.sharkNetNr);
               throw;
            }         

			  return bUpdate;
		  }
		  private Boolean AddUpdateEntry() {
         return true;
		  }
		  private Boolean AddParameterEntry(int paraIndex, string nameString, string valueString) {
         return true;
       }
      private Boolean AddContaminationEntry(System.Data.DataRow dr)
      {
         return true;
      }
      private Boolean AddLogEventEntry(System.Data.DataRow dr, int eventCode)
      {
         return true;
      }
      private System.Data.DataTable GetDataTable(System.Data.SqlClient.SqlCommand cmd)
      {
         try
         {
            SqlDataAdapter adaptor = new SqlDataAdapter();
            adaptor.SelectCommand = cmd;
            System.Data.DataTable dt = new System.Data.DataTable();
            adaptor.Fill(dt);
            return dt;
         }
         catch (Exception ex)
         {
            // The seconds part of the culture's long time pattern gets hundredths added; for
            // example, HH:mm:ss becomes HH:mm:ss.ff.
            string strTimePattern = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
            _uc.LogMessage(string.Format("* Unit {0} exception at {1}: {2}",
               _uc.sharkNetNr, DateTime.Now.ToString("yyyy-MM-dd " + strTimePattern), ex.Message));
               // Besides the log line, the message is kept in threadExMessage and written to the
               // exception file. The method then returns null instead of throwing, so callers must
               // check for null.
               _uc.threadExMessage = String.Copy(ex.Message);

            Global.LogExceptionToFile(Global.GetExceptionString(ex), _uc.sharkNetNr);
            return null;
         }
      }

	}
}
