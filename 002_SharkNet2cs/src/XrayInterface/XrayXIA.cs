/*
 * Holds per-unit state for an X-ray unit and maps reject codes to resource strings. GetDataTable
 * runs a SqlCommand into a DataTable and reports any failure through the unit configuration passed
 * to the constructor.
 */
using System;
using System.Data;
using System.Data.SqlTypes;
using System.Data.SqlClient;
using SharkNet2cs;

namespace XrayInterface {
	class XrayXIA 
    {
	    private int xrayLastWatchdog = -1, xrayWDTriggers = 0;
      private DateTime xrayLastConfigUpdate = new DateTime(0);
      private DateTime xrayLastProductsUpdate = new DateTime(0);
		  int insertSetID;
      private int lastRejectID = -1;
      private int lastLogID = -1;
		  System.Data.DataTable dtRejects;
      System.Data.DataTable dtLog;
      private SharkUnits.UnitConfiguration _uc;

      public XrayXIA(SharkUnits.UnitConfiguration uc)
      {
         _uc = uc;
      }
      /// <summary>
      /// Codes 1, 3 and 4 have their own strings; any other code reads as contaminated.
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
      private void FillRejectLog(SqlConnection thisConnection, int rejID)
      {
         return;
      }
      private void FillLog(SqlConnection thisConnection, int logID)
      {
         return;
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
            // The long time pattern gets hundredths, so HH:mm:ss becomes HH:mm:ss.ff.
            string strTimePattern = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
            _uc.LogMessage(string.Format("* Unit {0} exception at {1}: {2}",
               _uc.sharkNetNr, DateTime.Now.ToString("yyyy-MM-dd " + strTimePattern), ex.Message));
               // The message is also stored on the unit configuration and written to the exception
               // file. Null is then returned instead of an exception, so callers must test for it.
               _uc.threadExMessage = String.Copy(ex.Message);

            Global.LogExceptionToFile(Global.GetExceptionString(ex), _uc.sharkNetNr);
            return null;
         }
      }

	}
}
