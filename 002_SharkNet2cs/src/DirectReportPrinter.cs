using System;
using System.Management;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using System.Text;
using Microsoft.Reporting.WinForms;
using System.Windows.Forms;
using SharkNet2cs;


  


	/// <summary>
	/// Renders a LocalReport into one EMF stream per page and prints those pages with
	/// PrintDocument. Streams from doPrint stay open until Dispose or the next doPrint.
	/// </summary>
	public class DirectReportPrinter : IDisposable
	{
    private int m_currentPageIndex;
    private bool m_Landscape;
    private IList<Stream> m_streams;

    // Routine to provide to the report renderer, in order to
    // save an image for each page of the report.
    private Stream CreateStream(string name,
      string fileNameExtension, Encoding encoding,
      string mimeType, bool willSeek)
    {
        try
        {
            // Page files go to the Logs folder under SHARKNET2_LIGHT_DIRECTORY. FileMode.Create
            // overwrites a file of the same name left by an earlier render.
            string strTempDir = System.Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "Logs";
            Stream stream = new FileStream(strTempDir + "\\" + name + "." + fileNameExtension, FileMode.Create);

            // Kept so PrintPage can replay the page and Dispose can close it.
            m_streams.Add(stream);
            return stream;
        }
        catch (System.Exception ex)
        {
         Global.LogExceptionToFile(Global.GetExceptionString(ex));
           throw;
        }     
    }

    // Export the given report as an EMF (Enhanced Metafile) file.
    private void Export(LocalReport report)
    {
     try
     {
       string PageDefinition = "";
       // Portrait is 8.27in x 11in with a 1in left margin. Landscape is 11in x 8.5in with 0.5in
       // margins all round.
       if(!m_Landscape)
       PageDefinition = "<DeviceInfo>" + "  <OutputFormat>EMF</OutputFormat>" +
      "  <PageWidth>8.27in</PageWidth>" + 
        "  <PageHeight>11in</PageHeight>" +
        "  <MarginTop>0.5in</MarginTop>" +
        "  <MarginLeft>1in</MarginLeft>" +
        "  <MarginRight>0.5in</MarginRight>" +
        "  <MarginBottom>0.5in</MarginBottom>" +
        "</DeviceInfo>";
       else
       PageDefinition = "<DeviceInfo>" + "  <OutputFormat>EMF</OutputFormat>" +
           "  <PageWidth>11in</PageWidth>" +"  <PageHeight>8.5in</PageHeight>" +
      "  <MarginTop>0.5in</MarginTop>" +
        "  <MarginLeft>0.5in</MarginLeft>" +
        "  <MarginRight>0.5in</MarginRight>" +
        "  <MarginBottom>0.5in</MarginBottom>" +
        "</DeviceInfo>";
        // The page streams of an earlier doPrint are closed before new ones are made.
        Dispose();
        m_streams = new List<Stream>();
      Warning[] warnings;
			// The Image renderer with EMF output calls CreateStream once per page, in page order.
			report.Render("Image", PageDefinition, CreateStream, out warnings);
			foreach (Stream stream in m_streams)
			{
				// Rendering leaves each stream at its end, but the page image must be read from the start.
				stream.Position = 0;
			}
		}
     catch (System.Exception ex)
     {
        Global.LogExceptionToFile(Global.GetExceptionString(ex));
        throw;
     }    
		
	}

    // Handler for PrintPageEvents
    private void PrintPage(object sender, PrintPageEventArgs ev)
    {
      try
      {
        // The page is read as whatever image the renderer wrote to its stream (PNG here, libgdiplus cannot write EMF).
        Image pageImage = Image.FromStream(m_streams[m_currentPageIndex]);

        // Draw the report content
        ev.Graphics.DrawImage(pageImage, ev.PageBounds);
        pageImage.Dispose();

        // Prepare for the next page. Make sure we haven't hit the end.
        m_currentPageIndex++;
        // Printing stops after the last rendered page.
        ev.HasMorePages = (m_currentPageIndex < m_streams.Count);
        }
        catch (System.Exception ex)
        {
           Global.LogExceptionToFile(Global.GetExceptionString(ex));
           throw;
        }	
    }

    private void Print()
    {
    try
    { 
		  // If nothing was rendered, nothing is printed and no error is raised.
		  if (m_streams == null || m_streams.Count == 0)
			  return;
		  // An empty PrinterName setting keeps the system default printer.
		  PrintDocument printDoc = new PrintDocument();
      // Set the printer name
	  	if(SharkNet2cs.Properties.Settings.Default.PrinterName != "")
		  	printDoc.PrinterSettings.PrinterName = SharkNet2cs.Properties.Settings.Default.PrinterName;
        printDoc.DefaultPageSettings.Landscape = m_Landscape;
      // An unknown printer shows a message box and returns without printing or throwing.
      if (!printDoc.PrinterSettings.IsValid)
      {
        MessageBox.Show(string.Format(
         "Can't find printer \"{0}\".", printDoc.PrinterSettings.PrinterName),
         "Print Error");
        return;
      }
      printDoc.PrintPage += new PrintPageEventHandler(PrintPage);
      printDoc.Print();
        }
        catch (System.Exception ex)
        {
           Global.LogExceptionToFile(Global.GetExceptionString(ex));
           throw;
        }	
	}

    public void doPrint(LocalReport report, bool bLandscape)
    {
    try
    {
		m_Landscape = bLandscape;
      // Export the Report
      Export(report);
      // Print the Report
      m_currentPageIndex = 0;
          // PrintPage indexes m_streams from m_currentPageIndex, so the index must be 0 before
          // printing starts.
          Print();
    }
     catch (System.Exception ex)
     {
        Global.LogExceptionToFile(Global.GetExceptionString(ex));
        throw;
     }	
    }
    
	/// <summary>
	/// Printing Label
	/// </summary>
	public bool doLabelPrint(ReportViewer report, string PrinterName, double Width, double Height)
	{
		Warning[] warnings;
        // Width and Height are in centimetres. Replace turns a culture decimal comma into the dot
        // the device info needs, so 5,5 becomes 5.5.
        string PageDefinition = "<DeviceInfo>\r\n" +
                                "                <OutputFormat>EMF</OutputFormat>\r\n" +
                                "                <PageWidth>" + Width.ToString().Replace(",", ".") + "cm</PageWidth>\r\n" +
                                "                <PageHeight>" + Height.ToString().Replace(",", ".") + "cm</PageHeight>\r\n" + 
                                "                <MarginTop>0cm</MarginTop>\r\n" +
                                "                <MarginLeft>0cm</MarginLeft>\r\n" +
                                "                <MarginRight>0cm</MarginRight>\r\n" +
                                "                <MarginBottom>0cm</MarginBottom>\r\n" +
                              "            </DeviceInfo>";
		try
		{
            if (report != null)
			{
                m_streams = new List<Stream>();
                report.LocalReport.Render("Image", PageDefinition
				                     , CreateStream
				                     , out warnings);
    			foreach (Stream stream in m_streams)
	    		{
                    stream.Position = 0;
		    	}


                // A render with no pages makes the method return false.
                if (m_streams == null || m_streams.Count == 0)
                    throw new Exception("Error: no stream to print.");

                PrintDocument printDoc = new PrintDocument();
                printDoc.DocumentName = DateTime.Now.ToString("yyyyMMdd_HHmmss_") + report.Name + ".PDF";
                printDoc.PrinterSettings.Copies = 1;
                printDoc.PrinterSettings.PrinterName = PrinterName;

                PageSettings PageSetting = new PageSettings();
                PaperSize CustomPaperSize = new PaperSize();
                // PaperSize uses hundredths of an inch, and dividing centimetres by 0.0254
                // converts to that unit: 10 cm gives 393.7, rounded to 394.
                CustomPaperSize.Height = (int)(Math.Round(Height/0.0254));
                CustomPaperSize.Width = (int)(Math.Round(Width/0.0254));
                PageSetting.PaperSize = CustomPaperSize;
                printDoc.DefaultPageSettings = PageSetting;

                if (!printDoc.PrinterSettings.IsValid)
                    throw new Exception("Error: cannot find the default printer.");
                else
                {
                    printDoc.PrintPage += new PrintPageEventHandler(PrintPage);
                    m_currentPageIndex = 0;
                    printDoc.Print();
                }
			}
     	    else return false;
		}
		catch
		{
			// Every failure, including a render error or an invalid printer, comes back only as
			// false and is not logged here.
			return false;
		}
		finally
		{
			// Print has raised all PrintPage calls by this point, so the streams close after the
			// last page is drawn. Clearing the list leaves Dispose nothing to do.
			if (m_streams != null)
			{
				foreach (Stream stream in m_streams)
					stream.Close();
				m_streams = null;
	    	}
		}	
		return true;
	}
    
    public void Dispose() 
    {
      if (m_streams != null) 
      {
        foreach (Stream stream in m_streams)
          stream.Close();
        m_streams = null;
      }
    }
  }
