/*
 * Draws and fills the checkweigher views of the main form from cWDataSet: a line chart of single
 * product weights with their limit lines, a bar chart of the class counts, and a list of batch
 * figures. CreateWeightChart reads the ProductWeights rows and calls UpdateOverviewCW, which
 * refills listViewCW and the full-screen weight window. It then builds one x slot per product and
 * draws the curves from it. CreateWeightDistributionChart works only from the cumulative counts in
 * the last row. Both charts and the overview read the ProductWeights table, and the overview also
 * reads the Batches row at selectedBatchRow. The remaining handlers start a new batch, print or
 * save the batch report text, build a semicolon CSV header in batch_csv, and open the full-screen
 * weight window.
 */
using System;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using ZedGraph;

namespace SharkNet2cs;

public partial class Form1 : Form
{
    //
    // Summary:
    //     Erstellt die Produkt-Gewichts-Graphik im uebergebenen zgc.
    //
    // Parameters:
    //   zgc:
    //     Uebergabe parameter zgc ist eine Referenz auf das Graphik-Element.
    private void CreateWeightChart(ZedGraph.ZedGraphControl zgc)
    {
        // The count columns are read as running totals: row 0 gives the state at the first
        // recorded product and the last row gives the current batch totals, so only those two rows
        // supply counters.
        int rowCount = cWDataSet.ProductWeights.Rows.Count; //Anzahl Datensätze
        int startRow = 0;
        int pointCount = 0; int countPass; int countUnder; int countOver; int countMetal = 0; int countProducts = 0; int countOffset; int sortWeightCount = 0;
        if (rowCount > 0) //nur wenn es Produkte gibt
        {
            // countProducts ends as the first row's CountTotal minus its CountMetal; e.g.
            // CountTotal 5 and CountMetal 1 give 4, so three leading slots are filled further down
            // and the first row lands at x = 4.
            countProducts = Convert.ToInt32(cWDataSet.ProductWeights.Rows[0]["CountTotal"]); //anzahl aller produkte, sortiergewichte und metall
            countMetal = Convert.ToInt32(cWDataSet.ProductWeights.Rows[0]["CountMetal"]); //Anzahl metall
            countProducts -= countMetal; //Anzahl der produkte, sortiergewichte

            // Counts neighbouring row pairs with equal CountTotal; rows with totals 7, 7, 7 give
            // two pairs. The bound rowCount - 1 keeps Rows[i + 1] in range.
            for (int i = startRow; i < rowCount - 1; i++)
            {
                //Vorkommen von Sortiergewichte (Produkte mit gleichem CountTotal) feststellen, um Extraausgabe zu unterdrücken
                if (Convert.ToInt32(cWDataSet.ProductWeights.Rows[i + 1]["CountTotal"]) == Convert.ToInt32(cWDataSet.ProductWeights.Rows[i]["CountTotal"]))
                {
                    sortWeightCount++;
                }
            }

            // These last-row totals fix the final number of x slots; see the calculation after the
            // next loop.
            countPass = Convert.ToInt32(cWDataSet.ProductWeights.Rows[rowCount - 1]["CountPass"]);
            countUnder = Convert.ToInt32(cWDataSet.ProductWeights.Rows[rowCount - 1]["CountUnder"]);
            countOver = Convert.ToInt32(cWDataSet.ProductWeights.Rows[rowCount - 1]["CountOver"]);

            // Runs before the chart is built, so every chart update also offers the overview a
            // refresh, subject to the throttle inside UpdateOverviewCW.
            UpdateOverviewCW(); //Schreibt die Uebersicht und den Inhalt der Vollbildanzeige
    
            ZedGraph.GraphPane graphPane = zgc.GraphPane; //Anlegen variable für zed
            // Clearing objects and curves first keeps curves from earlier calls from piling up on
            // the same pane.
            graphPane.GraphObjList.Clear(); //GraphObjektlist
            graphPane.CurveList.Clear(); //Kurvenlist
            graphPane.Legend.IsVisible = false; //Legende ausblenden
            graphPane.Title.Text = SharkNet2cs.Properties.Resources.ActualProductWeigths; //Titel der Graphik
            graphPane.XAxis.Title.Text = SharkNet2cs.Properties.Resources.ProductCount; //X-Achsen Titel
            graphPane.YAxis.Title.Text = SharkNet2cs.Properties.Resources.ProductWeightG; //Y-Achsen titel
            pointCount = 0;
            // Counts rows with a non-negative GradeProduct that have any under, pass or over count
            // above zero.
            for (int row = startRow; row < rowCount; row++)
            {
                //Gibt es Daten in den Produkten mit GradeProduct größer gleich 0
                if (Convert.ToInt32(cWDataSet.ProductWeights.Rows[row]["GradeProduct"]) >= 0)
                {
                    if (Convert.ToInt32(cWDataSet.ProductWeights.Rows[row]["CountUnder"]) > 0 || Convert.ToInt32(cWDataSet.ProductWeights.Rows[row]["CountPass"]) > 0 || Convert.ToInt32(cWDataSet.ProductWeights.Rows[row]["CountOver"]) > 0)
                    {
                        pointCount++;
                    }
                }
            }

            // Net effect of these three lines: pointCount becomes countPass + countUnder +
            // countOver of the last row, whatever the loops above counted; e.g. 12 counted rows, 2
            // equal pairs and totals 30 + 4 + 1 give 10, an offset of 25 and a final value of 35.
            // Every array below has that length, one slot per graded product.
            pointCount -= sortWeightCount; //anzahl Daten keine Sortiergewichte
            countOffset = countPass + countUnder + countOver - pointCount; //Anzahl Produkte, zu schwer, zu leicht - Anzahl Daten
            pointCount += countOffset; //Produkt anzahl minus Sortiergewichte

            //Kurvendaten bereit stellen
            double[] weightsProduct = new double[pointCount];
            // All arrays start zero-filled, so any slot that is not written keeps 0 as weight and
            // as limit values.
            double[] weightsTU2 = new double[pointCount];
            double[] weightsTU1 = new double[pointCount];
            double[] weightsTO1 = new double[pointCount];
            double[] weightsTO2 = new double[pointCount];
            double[] weightsPass = new double[pointCount];
            double[] xValues = new double[pointCount];

            //bestimmt den Bereich für den Graph
            double tu2Start = Convert.ToDouble(cWDataSet.ProductWeights.Rows[0]["WeightTU2"]);
            double to2Start = Convert.ToDouble(cWDataSet.ProductWeights.Rows[0]["WeightTO2"]);
            double passStart = Convert.ToDouble(cWDataSet.ProductWeights.Rows[0]["WeightPass"]);
            // The y range starts as the TU2 and TO2 limits of row 0 mirrored around the pass
            // weight; pass 500, TU2 480 and TO2 520 give 460 to 540. Product weights outside that
            // range widen it in the main loop.
            double yMin = tu2Start + (tu2Start - passStart);
            double yMax = to2Start + (to2Start - passStart);
            // xMin and xMax start at opposite extremes so the first plotted x replaces both.
            double xMin = 1000000000.0;
            double xMax = -1000000000.0;
            int pointIndex = 0;

            //Fuer die vorangehenden Produkte nur die Grenzlinien (Pass, TU1, TO1, TO2, TU2)
            //des ersten Datensatzes ohne Produktgewicht eintragen
            if (countProducts > 1)
            {
                // This fills the slots for products before the first row with that row's limit
                // lines and a NaN weight, so the first real point lands at its own product
                // position. There are countProducts - 1 such slots, as far as the array reaches.
                for (int k = 0; k < countProducts - 1 && pointIndex < pointCount; k++)
                {
                    // x values are 1-based, so slot 0 is drawn at x = 1.
                    xValues[pointIndex] = pointIndex + 1;
                    weightsProduct[pointIndex] = double.NaN;
                    weightsTU2[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[0]["WeightTU2"]);
                    weightsTU1[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[0]["WeightTU1"]);
                    weightsTO1[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[0]["WeightTO1"]);
                    weightsTO2[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[0]["WeightTO2"]);
                    weightsPass[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[0]["WeightPass"]);
                    // Stops as soon as all pointCount slots are used, so the arrays are never
                    // written past their end.
                    if (++pointIndex >= pointCount)
                    {
                        break;
                    }
                }
            }


            //extrahiere Daten für den Graph
            for (int row = startRow; row < rowCount && pointIndex < pointCount; row++)
            {
                //graphe wenn untergewicht oder passgewicht oder übergewicht oder GradeProduct < 0?
                if (Convert.ToInt32(cWDataSet.ProductWeights.Rows[row]["CountUnder"]) > 0 || Convert.ToInt32(cWDataSet.ProductWeights.Rows[row]["CountPass"]) > 0 || Convert.ToInt32(cWDataSet.ProductWeights.Rows[row]["CountOver"]) > 0 || Convert.ToInt32(cWDataSet.ProductWeights.Rows[row]["GradeProduct"]) < 0)
                {
                    // Rows with GradeProduct below zero pass the outer test but plot nothing and
                    // take no slot.
                    if (Convert.ToInt32(cWDataSet.ProductWeights.Rows[row]["GradeProduct"]) >= 0)
                    {
                        weightsProduct[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[row]["WeightProduct"]);//aktuelles Produkt
                        // Of a run of rows sharing one CountTotal, only the last row takes a slot,
                        // so each CountTotal value occupies a single x position.
                        if (row >= rowCount - 1 || Convert.ToInt32(cWDataSet.ProductWeights.Rows[row + 1]["CountTotal"]) != Convert.ToInt32(cWDataSet.ProductWeights.Rows[row]["CountTotal"])) // Weiteres Sortiergewicht, dann ja kein Produkt !!
                        {
                            // When that run had more than one row, the slot keeps its limit lines,
                            // but the product weight is set to NaN, which ZedGraph leaves as a gap
                            // in the blue curve.
                            if (row > 0 && Convert.ToInt32(cWDataSet.ProductWeights.Rows[row - 1]["CountTotal"]) == Convert.ToInt32(cWDataSet.ProductWeights.Rows[row]["CountTotal"])) // vorheriges Sortiergewicht,dann  kein Punkt an diese Stelle beachten
                            {
                                weightsProduct[pointIndex] = double.NaN;
                            }

                            // x is the slot number, not the row number, so leading and gap slots
                            // push later rows to their product position.
                            xValues[pointIndex] = pointIndex + 1; //derzeitiger Index des Arrays
                            if (xValues[pointIndex] > xMax) //Maximum der x-Achse
                            {
                                xMax = xValues[pointIndex];
                            }

                            if (xValues[pointIndex] < xMin) //Minimum der x_Achse
                            {
                                xMin = xValues[pointIndex];
                            }

                            weightsTU2[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[row]["WeightTU2"]);
                            weightsTU1[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[row]["WeightTU1"]);
                            weightsTO1[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[row]["WeightTO1"]);
                            weightsTO2[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[row]["WeightTO2"]);
                            weightsPass[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[row]["WeightPass"]);
                            // Comparisons with NaN are false both ways, so NaN weights never
                            // change yMin or yMax.
                            if (weightsProduct[pointIndex] < yMin) //Minimum der Graphik y-Achse
                            {
                                yMin = weightsProduct[pointIndex]; //aktuelle Produkt
                            }

                            if (weightsProduct[pointIndex] > yMax) //Maximale Graphik y-Achse
                            {
                                yMax = weightsProduct[pointIndex];// aktuelle Produkt
                            }
                            //letzter Graph?
                            if (++pointIndex >= pointCount)
                            {
                                break;
                            }
                            //Überspringen der Produkte, die Sortiergewichte sind
                            if (row < rowCount - 1 || row == rowCount - 1)
                            {
                                int gapCount = 0;
                                if (row < rowCount - 1)
                                {
                                    // The gap is the number of non-metal products between this row
                                    // and the next; CountTotal 10 with CountMetal 0, followed by
                                    // 13 with 1, gives 13 - 10 - 1 - 1 = 1 empty slot, drawn with
                                    // this row's limits.
                                    gapCount = Convert.ToInt32(cWDataSet.ProductWeights.Rows[row + 1]["CountTotal"]) - Convert.ToInt32(cWDataSet.ProductWeights.Rows[row]["CountTotal"]) - (Convert.ToInt32(cWDataSet.ProductWeights.Rows[row + 1]["CountMetal"]) - Convert.ToInt32(cWDataSet.ProductWeights.Rows[row]["CountMetal"])) - 1;
                                }

                                if (row == rowCount - 1)
                                {
                                    // After the last row, every remaining slot is filled with the
                                    // last row's limits, so the limit lines reach the end of the x
                                    // range.
                                    gapCount = pointCount - pointIndex;
                                }
                                //mehrere Sortiergewichte vorhanden
                                if (gapCount > 0)
                                {
                                    for (int m = 0; m < gapCount; m++)
                                    {
                                        xValues[pointIndex] = pointIndex + 1; //Arrayindex
                                        weightsProduct[pointIndex] = double.NaN;
                                        //übergabe der alten linien
                                        weightsTU2[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[row]["WeightTU2"]);
                                        weightsTU1[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[row]["WeightTU1"]);
                                        weightsTO1[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[row]["WeightTO1"]);
                                        weightsTO2[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[row]["WeightTO2"]);
                                        weightsPass[pointIndex] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[row]["WeightPass"]);
                                        // This break ends only the gap loop; the row loop
                                        // condition pointIndex < pointCount then ends the row loop
                                        // as well.
                                        if (++pointIndex >= pointCount)
                                        {
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            //Farbe für die Zeichenfläche setzen
            graphPane.Chart.Fill = new ZedGraph.Fill(Color.FromArgb(255, 255, 245), Color.FromArgb(255, 255, 190), 90f);
            //zeichnen der Kurven
            graphPane.AddCurve("Product Weight", xValues, weightsProduct, Color.Blue).Symbol.Fill = new ZedGraph.Fill(Color.White);
            
            // A curve with a single point draws no line segment, so the limit symbols are switched
            // on only when there is exactly one slot.
            graphPane.AddCurve("TU2", xValues, weightsTU2, Color.Red).Symbol.IsVisible = pointCount == 1;
            graphPane.AddCurve("TU1", xValues, weightsTU1, Color.Orange).Symbol.IsVisible = pointCount == 1;
            graphPane.AddCurve("TO1", xValues, weightsTO1, Color.DarkGreen).Symbol.IsVisible = pointCount == 1;
            graphPane.AddCurve("TO2", xValues, weightsTO2, Color.Black).Symbol.IsVisible = pointCount == 1;
            graphPane.AddCurve("Pass Weight", xValues, weightsPass, Color.Gray).Symbol.IsVisible = pointCount == 1;
            // With one slot the x axis scales itself around it; otherwise it spans 1 to pointCount
            // + 1, leaving one empty unit after the last slot.
            if (pointCount == 1)
            {
                // Both branches use the same y range, which is the mirrored limits widened by any
                // product weight outside them.
                graphPane.YAxis.Scale.Min = yMin;
                graphPane.YAxis.Scale.Max = yMax;
                graphPane.XAxis.Scale.MinAuto = true;
                graphPane.XAxis.Scale.MaxAuto = true;
            }
            else
            {
                graphPane.YAxis.Scale.Min = yMin;
                graphPane.YAxis.Scale.Max = yMax;
                graphPane.XAxis.Scale.Min = 1.0;
                graphPane.XAxis.Scale.Max = pointCount + 1;
            }
            // Major and minor y gridlines make it easier to read single weights against the limit
            // lines.
            graphPane.YAxis.MajorGrid.IsVisible = true;
            graphPane.YAxis.MinorGrid.IsVisible = true;
            //Hintergrundfarbe Prozesszustand
            graphPane.Fill = new ZedGraph.Fill(Color.WhiteSmoke, Color.Lavender, 0f);
            //Achsen-Skalierung neu berechnen
            zgc.AxisChange();
            // Refresh repaints after AxisChange has recomputed the scales still left on automatic,
            // which is the x axis in the single-slot case.
            zgc.Refresh();
        }
        else
        {
            //lösche listview
            listViewCW.Items.Clear();

            // With no rows, the pane and the overview list are emptied so no earlier batch stays
            // visible; titles and fills keep their last values.
            ZedGraph.GraphPane graphPane = zgc.GraphPane; //Anlegen variable für zed
            graphPane.GraphObjList.Clear(); //GraphObjektlist
            graphPane.CurveList.Clear(); //Kurvenlist
            graphPane.Legend.IsVisible = false; //Legende ausblenden
            zgc.Refresh();
        }
    }

    //
    // Summary:
    //     Schreibt Key-Kennzahlen aus der CWDataSet.Batches- und ProductWeights-Tabelle
    //     im Overview-Tab. Wird von CreateWeightChart aufgerufen.
    public void UpdateOverviewCW()
    {
            // A table with exactly one row always refreshes, so the first product of a batch shows
            // at once. Otherwise the list is rebuilt at most once per second and only while the
            // overview tab is selected.
            if ((cWDataSet.ProductWeights.Rows.Count == 1) || (cWDataSet.ProductWeights.Rows.Count > 0 && lastUpdateOverview.AddSeconds(1.0) < DateTime.Now && tabControlCW.SelectedTab == tabPageOverview))
            {
                int lastRow = cWDataSet.ProductWeights.Rows.Count - 1;
                // Stamped before the list is built; this starts the next one-second wait.
                lastUpdateOverview = DateTime.Now; //letzte Uhrzeit Batchupdate
                BatchStatistics batchStatistics = new BatchStatistics();
                // BatchStatistics works from the whole ProductWeights table and supplies the
                // give-away, total weight, class counts and ratios shown below.
                batchStatistics.Calculate(cWDataSet.ProductWeights);
                // selectedBatchRow indexes the Batches table and must be in range, or this lookup
                // throws.
                object batchNumber = cWDataSet.Batches.Rows[selectedBatchRow]["BatchNumber"] ??
                            cWDataSet.Batches.Rows[selectedBatchRow]["BatchIndex"];
                // An empty BatchNumber falls back to BatchIndex, which is then converted to an
                // integer for display.
                if (batchNumber.ToString() == string.Empty)
                {
                    batchNumber = cWDataSet.Batches.Rows[selectedBatchRow]["BatchIndex"];
                }

                // One array serves every list row. Each ListViewItem takes its sub-item texts when
                // it is constructed, so later writes to the array leave added rows unchanged. The
                // third column carries over unless it is reset, which is why some rows set it to
                // an empty string.
                string[] items = new string[3];
                this.listViewCW.Items.Clear();
                items[0] = SharkNet2cs.Properties.Resources.CWProductNr;
                // Two-digit product number; e.g. 7 shows as 07.
                items[1] = Convert.ToInt32(cWDataSet.ProductWeights.Rows[lastRow]["NumberProduct"]).ToString("00");
                items[2] = Convert.ToString(cWDataSet.Batches.Rows[selectedBatchRow]["ProductName"]);
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWBatchNumber;
                items[1] = Convert.ToInt32(batchNumber).ToString();
                items[2] = "";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWBatchSize;
                items[1] = Convert.ToInt32(cWDataSet.ProductWeights.Rows[lastRow]["CountTotal"]).ToString();
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWPassWeight;
                // N1 gives one decimal with the current culture's separators; e.g. 498.26 becomes
                // 498.3 followed by the gram unit.
                items[1] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[lastRow]["WeightPass"]).ToString("N1") + " g";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWLastWeight;
                items[1] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[lastRow]["WeightProduct"])
                               .ToString("N1") +
                           " g";
                this.listViewCW.Items.Add(new ListViewItem(items));
                // The full-screen window receives the same last-weight text, but only while it
                // exists and is visible.
                if (fullScreenForm != null && fullScreenForm.Visible)
                {
                    fullScreenForm.SetText(items[1]);
                }

                items[0] = SharkNet2cs.Properties.Resources.CWAvgWeight;
                items[1] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[lastRow]["WeightAvg"]).ToString("N1") + " g";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWGiveAway;
                // Give-away is shown in grams in the second column and as a percentage with two
                // decimals in the third.
                items[1] = batchStatistics.GiveAway.ToString("N1") + " g";
                items[2] = batchStatistics.RatioGiveAway.ToString("N2") + " %";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWTotalWeight;
                // Resetting the third column keeps the give-away percentage off the weight and
                // limit rows that follow.
                items[1] = batchStatistics.SumWeightsTotal.ToString("N1") + " g";
                items[2] = "";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWWeightTare;
                items[1] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[lastRow]["WeightTare"])
                               .ToString("N1") +
                           " g";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWOverweightTO2;
                // Limit values come from the last row, so a limit change during the batch shows
                // its current value.
                items[1] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[lastRow]["WeightTO2"]).ToString("N1") + " g";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWOverweightTO1;
                items[1] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[lastRow]["WeightTO1"]).ToString("N1") + " g";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWUnderWeightTU1;
                items[1] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[lastRow]["WeightTU1"]).ToString("N1") + " g";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWUnderWeightTU2;
                items[1] = Convert.ToDouble(cWDataSet.ProductWeights.Rows[lastRow]["WeightTU2"]).ToString("N1") + " g";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWCountUnder;
                // Each count row pairs the absolute count with its share of the batch in the third
                // column.
                items[1] = batchStatistics.CountUnder.ToString();
                items[2] = batchStatistics.RatioWeightsUnder.ToString("N2") + "%";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWCountPass;
                items[1] = batchStatistics.CountPass.ToString();
                items[2] = batchStatistics.RatioWeightsPass.ToString("N2") + "%";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWCountOver;
                items[1] = batchStatistics.CountOver.ToString();
                items[2] = batchStatistics.RatioWeightsOver.ToString("N2") + "%";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWCountMetal;
                items[1] = batchStatistics.CountMetal.ToString();
                items[2] = batchStatistics.RatioWeightsMetal.ToString("N2") + "%";
                this.listViewCW.Items.Add(new ListViewItem(items));
                items[0] = SharkNet2cs.Properties.Resources.CWCountInvalid;
                items[1] = batchStatistics.CountInvalid.ToString();
                items[2] = batchStatistics.RatioWeightsInvalid.ToString("N2") + "%";
                this.listViewCW.Items.Add(new ListViewItem(items));
                // Refresh repaints the list at once instead of waiting for the next paint cycle.
                this.listViewCW.Refresh();
            }
        }

        /// <summary>
        /// Returns the text before the first '=', dropping the character just before it and any
        /// trailing spaces; 'Batch =x' gives 'Batch'. Text with no '=', or with '=' in first place,
        /// is returned whole with only its trailing spaces trimmed.
        /// </summary>
        private string SplitColumnName(string cText)
    {
        int index = cText.IndexOf('=');
        return (index <= 0) ? cText.TrimEnd() : cText.Substring(0, index - 1).TrimEnd();
    }

    private void InitCsvColumns()
    {
        // Reset first, so repeated calls build one header instead of appending to an old one.
        batch_csv = "";
        // Builds one semicolon-separated header line of 35 columns that ends in a newline. Sum,
        // average and ratio names recur because the under, pass and over groups each carry them.
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_UNITNAME) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_PRODUCTNR) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_BATCHINDEX) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_BATCHSTART) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_BATCHEND) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_UNDERWEIGHT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_UNDERCOUNT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_SUMWEIGHT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_AVERAGE) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_RATIO) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_TU1REJECTS) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_TU2REJECTS) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_PASSWEIGHT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_PASSCOUNT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_SUMWEIGHT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_AVERAGE) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_RATIO) + ";";
        // The sigma column is the only one with the gram unit appended to its name.
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_SIGMA) + " " + SharkNet2cs.Properties.Resources.BR_UNIT_GRAM + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_TU1ACCEPTS) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_RATIOTU2TU1) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_OVERWEIGHT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_OVERCOUNT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_SUMWEIGHT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_AVERAGE) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_RATIO) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_METALCOUNT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_RATIO) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_INVALIDCOUNT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_RATIO) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_TAREWEIGHT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_TOTALCOUNT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_TOTALWEIGHT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_MINWEIGHT) + ";";
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_MAXWEIGHT) + ";";
        // The last column ends with a newline instead of a semicolon, which closes the header
        // line.
        batch_csv = batch_csv + SplitColumnName(SharkNet2cs.Properties.Resources.BR_GIVEAWAY) + "\n";
    }

    public void SaveProductStatistics(int sharkNetNr, DateTime startTime, DateTime stopTime, string Filename)
    {
    }

    public void UpdateBatchReport(RichTextBoxPrintCtrl.RichTextBoxPrintCtrl batchBox, CWDataSet cwds, int sharkNetNr, bool bPrintAll)
    {
    }

    public void AutoPrintBatchReport(int sharkNetNr, DateTime startTime, DateTime stopTime)
    {
    }

    //
    // Summary:
    //     Erstellt die Produkt-Gewichtsverteilungs-Graphik im uebergebenen zgc.
    //
    // Parameters:
    //   zgc:
    //     Uebergabe parameter zgc ist eine Referenz auf das Graphik-Element.
    public void CreateWeightDistributionChart(ZedGraph.ZedGraphControl zgc)
    {
        // Only the last row is read, because its counters are the batch totals.
        int rowCount = cWDataSet.ProductWeights.Rows.Count;
        if (rowCount > 0)
        {
            GraphPane graphPane = zgc.GraphPane;
            graphPane.GraphObjList.Clear();
            graphPane.CurveList.Clear();
            graphPane.Legend.IsVisible = false;
            graphPane.Title.Text = SharkNet2cs.Properties.Resources.ProductWeightDistribution;
            graphPane.XAxis.Title.Text =
                SharkNet2cs.Properties.Resources.ProductCounts; //X-Achsen Titel Anzahl der Produkte
            graphPane.YAxis.Title.Text =
                SharkNet2cs.Properties.Resources.WeightClass; //Y-Achsen Titel Gewichtsklassen/Klassifikierung
            // The zero line is turned off; on a text category axis it has no meaning.
            graphPane.YAxis.MajorGrid.IsZeroLine = false;
            PointPairList pointPairList = new PointPairList(); //Datenpairliste,zum Zeichnen
            string[] weightClasses = new string[5]
                {
                    SharkNet2cs.Properties.Resources.Invalid, SharkNet2cs.Properties.Resources.Metal,
                    SharkNet2cs.Properties.Resources.Under, SharkNet2cs.Properties.Resources.Pass,
                    SharkNet2cs.Properties.Resources.Over
                };
            //Daten aus der ProductWeights-Tabelle laden
            double countInvalid = Convert.ToInt32(cWDataSet.ProductWeights.Rows[rowCount - 1]["CountInvalid"]);
            double countMetal = Convert.ToInt32(cWDataSet.ProductWeights.Rows[rowCount - 1]["CountMetal"]);
            double countUnder = Convert.ToInt32(cWDataSet.ProductWeights.Rows[rowCount - 1]["CountUnder"]);
            double countPass = Convert.ToInt32(cWDataSet.ProductWeights.Rows[rowCount - 1]["CountPass"]);
            double countOver = Convert.ToInt32(cWDataSet.ProductWeights.Rows[rowCount - 1]["CountOver"]);
            // The order of counts must match weightClasses: the bar for counts[i] is labelled
            // weightClasses[i].
            double[] counts = new double[5] { countInvalid, countMetal, countUnder, countPass, countOver };
            //Balkendiagramm zeichnen
            BarItem barItem = graphPane.AddBar("Counts", counts, null, Color.Blue);
            barItem.Bar.Fill = new ZedGraph.Fill(Color.Blue, Color.White, Color.Blue, 90f);
            // Base Y draws horizontal bars with the categories on the y axis, which is why the y
            // axis carries the text labels and the x axis the counts.
            graphPane.BarSettings.Base = BarBase.Y;
            graphPane.YAxis.MajorTic.IsBetweenLabels = true;
            graphPane.YAxis.Scale.TextLabels = weightClasses;
            graphPane.YAxis.Type = AxisType.Text;
            //Farbe für die Zeichenfläche setzen
            graphPane.Chart.Fill =
                new ZedGraph.Fill(Color.FromArgb(255, 255, 245), Color.FromArgb(255, 255, 190), 90f);
            //Hintergrundfarbe Prozesszustand
            graphPane.Fill = new ZedGraph.Fill(Color.WhiteSmoke, Color.Lavender, 0f);
            //Achsen-Skalierung neu berechnen
            zgc.AxisChange();
            // Labels are created after AxisChange because their positions depend on the computed
            // scale; the format f0 prints counts without decimals.
            BarItem.CreateBarLabels(graphPane, false, "f0");
            zgc.Refresh();
        }
        else
        {
            // With no rows the pane is emptied so an earlier distribution does not remain on
            // screen.
            GraphPane graphPane = zgc.GraphPane;
            graphPane.GraphObjList.Clear();
            graphPane.CurveList.Clear();
            graphPane.Legend.IsVisible = false;
            zgc.Refresh();
        }
    }

    private void buttonStartNewBatch_Click(object sender, EventArgs e)
    {
        // A unit number of 0 or below means no unit is selected, and the click then does nothing.
        int selectedUnitNr = getSelectedUnitNr();
        if (selectedUnitNr > 0)
        {
            int unitTableRow = getUnitTableRow(selectedUnitNr);
            // The coordinator receives the unit's table row, not its unit number.
            _coordinator.ResetProductCounter(unitTableRow);
            MessageBox.Show(SharkNet2cs.Properties.Resources.StartNewBatch,
                SharkNet2cs.Properties.Resources.ApplicationCaption, MessageBoxButtons.OK,
                MessageBoxIcon.Asterisk);
        }
    }

    private void buttonPrintBatch_Click(object sender, EventArgs e)
    {
        PrintDialog printDialog = new PrintDialog();
        if (printDialog.ShowDialog() == DialogResult.OK)
        {
            // The settings chosen in the dialog are copied to the shared print document before it
            // prints.
            printDocument1.PrinterSettings = printDialog.PrinterSettings;
            // IsValid is false when the chosen printer name does not match an installed printer.
            if (printDocument1.PrinterSettings.IsValid)
            {
                // printDocBox tells the PrintPage handler which box to print, so it must be set
                // before Print starts the job.
                printDocBox = richTextBoxBatch;
                printDocument1.Print();
            }
            else
            {
                MessageBox.Show($"Can't find printer \"{printDocument1.PrinterSettings.PrinterName}\".",
                    "Print Error");
            }
        }
    }

    private void buttonSaveBatch_Click(object sender, EventArgs e)
    {
        try
        {
            // Saving is offered only when at least one batch row exists.
            if (cWDataSet.Batches.Rows.Count > 0)
            {
                SaveFileDialog saveFileDialog = new SaveFileDialog();
                saveFileDialog.DefaultExt = "*.txt";
                saveFileDialog.Filter = "TXT Files (*.txt)|*.txt|CSV Files (*.csv)|*.csv";
                // The default name is BATCH_ followed by the first batch row's BatchIndex and the
                // current time as _yyyyMMdd_HHmmss.
                saveFileDialog.FileName = "BATCH_" + cWDataSet.Batches.Rows[0]["BatchIndex"].ToString() +
                                          DateTime.Now.ToString("_yyyyMMdd_HHmmss");
                if (saveFileDialog.ShowDialog() == DialogResult.OK)
                {
                    if (saveFileDialog.FileName.Length > 0)
                    {
                        // FilterIndex is 1-based: 1 is the TXT entry, which writes the report text
                        // as plain text, and any other value takes the CSV path.
                        if (saveFileDialog.FilterIndex == 1)
                        {
                            richTextBoxBatch.SaveFile(saveFileDialog.FileName,
                                RichTextBoxStreamType.PlainText);
                        }
                        else
                        {
                            // append: true adds to an existing file, so saving again to the same
                            // CSV adds another header line. The text is written in code page 1252.
                            StreamWriter streamWriter = new StreamWriter(saveFileDialog.FileName, append: true,
                                Encoding.GetEncoding(1252));
                            streamWriter.WriteLine(batch_csv);
                            streamWriter.Close();
                        }
                    }
                }
            }
            else
            {
                MessageBox.Show("No batch data available yet.",
                    SharkNet2cs.Properties.Resources.ApplicationCaption, MessageBoxButtons.OK,
                    MessageBoxIcon.Asterisk);
            }
        }
        catch (Exception ex)
        {
            // Any failure, such as a locked file, is shown in a message box instead of leaving the
            // click handler.
            MessageBox.Show(ex.Message, SharkNet2cs.Properties.Resources.ApplicationCaption, MessageBoxButtons.OK,
                MessageBoxIcon.Asterisk);
        }
    }

    private void dataGridViewBatches_SelectionChanged(object sender, EventArgs e)
    {
        // bCWUpdateInProgress suppresses this refresh while a CW update runs, so selection changes
        // made by that update do not start a nested UpdateCWDisplay.
        if (!bCWUpdateInProgress)
        {
            UpdateCWDisplay(false);
            // Moves the select time a day into the past.
            lastBatchSelectTime = DateTime.Now.AddHours(-24.0);
        }
    }

    private void dataGridViewBatches_DoubleClick(object sender, EventArgs e)
    {
        // Switches to tab index 2 only when lastBatchSelectTime is at most two seconds old; the
        // selection handler above sets it a day in the past.
        if (lastBatchSelectTime.AddSeconds(2.0) >= DateTime.Now)
        {
            tabControlCW.SelectedIndex = 2;
        }
    }

    private void printDocument1_BeginPrint(object sender, PrintEventArgs e)
    {
        // Each print job starts at character 0 of the box.
        checkPrint = 0;
    }

    private void printDocument1_PrintPage(object sender, PrintPageEventArgs e)
    {
        // Falls back to the batch box when no box has been chosen, e.g. for a job not started from
        // buttonPrintBatch_Click.
        if (printDocBox == null)
        {
            printDocBox = richTextBoxBatch;
        }

        // Print receives the start position and the text length and returns the position it
        // reached. While that position is below TextLength another page is requested, and the next
        // call resumes from there.
        checkPrint = printDocBox.Print(checkPrint, printDocBox.TextLength, e);
        if (checkPrint < printDocBox.TextLength)
        {
            e.HasMorePages = true;
        }
        else
        {
            e.HasMorePages = false;
        }
    }

    private void checkBoxBatchReport_CheckedChanged(object sender, EventArgs e)
    {
        // The setting is the inverse of the box: checked means ShowAllBatches is false. It is
        // saved at once, and the report is then rebuilt for the selected unit.
        SharkNet2cs.Properties.Settings.Default.ShowAllBatches = (!checkBoxBatchReport.Checked);
        SharkNet2cs.Properties.Settings.Default.Save();
        UpdateBatchReport(richTextBoxBatch, cWDataSet, getSelectedUnitNr(), false);
    }

    private void button11_Click(object sender, EventArgs e)
    {
        // A missing or hidden window is replaced by a new WeightForm; a visible one is only
        // brought to the front.
        if (fullScreenForm == null || !fullScreenForm.Visible)
        {
            fullScreenForm = new WeightForm();
            fullScreenForm.Show();
            // Fills the new window with the last weight, under the same row-count, one-second and
            // tab conditions as every UpdateOverviewCW call.
            UpdateOverviewCW();
        }
        else
        {
            fullScreenForm.Activate();
        }
    }
}
