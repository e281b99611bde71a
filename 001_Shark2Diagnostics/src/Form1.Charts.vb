' Shows one recorded analysis file as stacked strip charts and lets the user step through
' metal-alarm events, classify them and save the result. The alarm chart is the way in: a
' double-click or the arrow keys call SetNewMarkerPosition. That method moves the marker, looks up
' the event's analysis file and calls GenerateCharts, which rebuilds the whole chart from that
' file. selectedMetalX, currentADFileName and the class bitmasks are shared between handlers, so
' the marker index must be set before the file lookup and the redraw. The Next, Previous and Open
' buttons bypass the alarm table and point currentADFileName straight at a csv file.
Imports Accord.Math
Imports System.Data
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Sub GenerateCharts()
        ' Rebuilds the stacked chart from currentADFileName each time it is called, one chart area
        ' per selected label, with nothing kept between calls. Any exception is logged and leaves
        ' the panel empty or partly built.
        Try
            ' bFormLoaded guards both the body and the ResumeLayout in Finally, so layout is only
            ' resumed when it was suspended here.
            If bFormLoaded Then

                Dim graphWidth As Integer = PanelGraphs.Size.Width
                Dim graphHeight As Integer = PanelGraphs.Size.Height
                PanelGraphs.SuspendLayout()
                ' The panel is emptied and the old chart disposed before reading, so a file that
                ' yields no samples leaves no chart from the previous selection.
                If Not IsNothing(stackedChart) Then stackedChart.Dispose()
                PanelGraphs.Controls.Clear()
                ' The sample count drives everything below: the wavelet step gets it even when it
                ' is zero, and zero samples skip the chart build.
                Dim samplesRead As Integer = ReadAnalysisFileToBuffer(currentADFileName)
                CalculateWaveletTransform(samplesRead)

                If samplesRead > 0 Then
                    Dim setId As Integer = 0
                    If Not IsNothing(dtMetal) Then
                        ' The SetID comes from the alarm row under the marker; with no table or no
                        ' rows it falls back to 0, and that value selects the digital channel
                        ' names and limits.
                        setId = If(dtMetal.Rows.Count > 0, Convert.ToInt32(dtMetal.Rows(selectedMetalX).Item("SetID")), 0)
                    End If
                    Dim digitalNames() As String = sqlDB.GetDigitalInOutNames(setId)
                    Dim stackedChartCurrentLimits() As Double = sqlDB.GetAmplificationXY(setId)
                    Dim stackedChartCount As Integer = GetSelectedGraphsCount(stackedChartLabels)
                    ' The height is split evenly between the selected graphs, with 4 pixels of
                    ' margin; with none selected the whole height is used. Dividing by / and
                    ' assigning to Integer rounds, so 400 px and 3 graphs gives 132.
                    Dim stackedChartHeight As Integer = If(stackedChartCount > 0, (graphHeight - 4) / stackedChartCount, (graphHeight - 4))
                    Dim stackedChartOffset As Integer = 2

                    'Initialize chart
                    stackedChart = New DataVisualization.Charting.Chart()
                    stackedChart.Name = "Chart0"
                    stackedChartLegend = New DataVisualization.Charting.Legend()
                    stackedChartLegend.Name = "Legend0"
                    stackedChart.Legends.Add(stackedChartLegend)

                    ' Each analog area adds one series and each digital area adds eight. Series
                    ' indices therefore run ahead of the area index, and this offset tracks that
                    ' gap.
                    Dim digitalSeriesNrOffset As Integer = 0
                    For cnt = 0 To stackedChartCount - 1
                        stackedChartArea(cnt) = New DataVisualization.Charting.ChartArea With {.Name = "Area" + (cnt + 1).ToString}
                        stackedChartArea(cnt).AxisX.LabelStyle.Enabled = False
                        stackedChartArea(cnt).AxisY.LabelAutoFitMaxFontSize = 7
                        stackedChartArea(cnt).AxisY.LabelAutoFitMinFontSize = 7
                        stackedChart.ChartAreas.Add(stackedChartArea(cnt))

                        ' Digital in and digital out are recognised only by an exact match with
                        ' the resource label text.
                        Dim isDigital As Boolean = stackedChartLabels(cnt) = My.Resources.LabelDigitalOut Or stackedChartLabels(cnt) = My.Resources.LabelDigitalIn
                        If Not isDigital Then
                            stackedChartSeries(cnt) = New DataVisualization.Charting.Series With {.Name = stackedChartLabels(cnt), .ChartArea = stackedChartArea(cnt).Name, .LegendText = stackedChartLabels(cnt), .IsVisibleInLegend = False}
                            stackedChart.Series.Add(stackedChartSeries(cnt))
                        Else
                            For bitcnt = 0 To 7

                                ' The eight bit series of a digital area take consecutive indices
                                ' starting at cnt plus the offset, and all of them are drawn in
                                ' the same area.
                                stackedChartSeries(cnt + bitcnt + digitalSeriesNrOffset) = New DataVisualization.Charting.Series With {.Name = stackedChartLabels(cnt) + bitcnt.ToString, .ChartArea = stackedChartArea(cnt).Name, .LegendText = stackedChartLabels(cnt), .IsVisibleInLegend = False}
                                stackedChart.Series.Add(stackedChartSeries(cnt + bitcnt + digitalSeriesNrOffset))
                            Next
                        End If

                        stackedChartTitle(cnt) = New DataVisualization.Charting.Title With {.Name = "Title" + (cnt + 1).ToString}
                        stackedChartTitle(cnt).IsDockedInsideChartArea = True
                        stackedChartTitle(cnt).DockedToChartArea = stackedChartArea(cnt).Name
                        stackedChartTitle(cnt).Visible = True
                        stackedChart.Titles.Add(stackedChartTitle(cnt))

                        ' Positions are percentages of the chart. Four graphs give Y = 0, 24.5, 49
                        ' and 73.5, each 24.5 high, inside a 98% band.
                        stackedChartArea(cnt).Position.X = 1
                        stackedChartArea(cnt).Position.Y = If(stackedChartCount > 0, (cnt * 98) / stackedChartCount, 98)
                        stackedChartArea(cnt).Position.Height = If(stackedChartCount > 0, (98) / stackedChartCount, 98)
                        stackedChartArea(cnt).Position.Width = 98
                        stackedChartArea(cnt).AxisY.Title = stackedChartLabels(cnt)
                        stackedChartArea(cnt).AxisY.TextOrientation = DataVisualization.Charting.TextOrientation.Horizontal
                        stackedChartArea(cnt).AxisY.IsStartedFromZero = False
                        Dim f As New System.Drawing.Font("Arial", 7)
                        stackedChartArea(cnt).AxisY.LabelStyle.Font = f
                        ' Later areas align vertically with the first so their X axes line up
                        ' sample for sample. Only the first pass sets the pixel bounds of the
                        ' whole chart.
                        If cnt > 0 Then
                            stackedChartArea(cnt).AlignWithChartArea = stackedChart.ChartAreas(0).Name
                            stackedChartArea(cnt).AlignmentOrientation = DataVisualization.Charting.AreaAlignmentOrientations.Vertical
                        Else
                            stackedChart.SetBounds(2, 2, graphWidth - 4, graphHeight - 4)
                        End If

                        If Not isDigital Then
                            For i As Integer = 0 To samplesRead - 1
                                ' The X value is the sample index, so every area shares the same
                                ' 0..samplesRead-1 axis.
                                Dim yValue As Integer = GetValueByLabel(stackedChartLabels(cnt), i)
                                ' Example: area 0 analog uses series 0; area 1 digital, offset 0,
                                ' uses series 1..8; the offset then becomes 7, so an analog area 2
                                ' uses series 2+7 = 9.
                                stackedChart.Series(cnt + digitalSeriesNrOffset).Points.AddXY(CDbl(i), CDbl(yValue))
                            Next
                            stackedChart.Series(cnt + digitalSeriesNrOffset).ChartType = DataVisualization.Charting.SeriesChartType.Line
                            stackedChart.Series(cnt + digitalSeriesNrOffset).Color = Color.Blue
                        Else
                            For bitcnt = 0 To 7
                                ' RangeColumn needs two Y values per point, a low and a high one,
                                ' which the sample loop below provides.
                                stackedChart.Series(cnt + bitcnt + digitalSeriesNrOffset).YValuesPerPoint = 2
                                stackedChart.Series(cnt + bitcnt + digitalSeriesNrOffset).ChartType = DataVisualization.Charting.SeriesChartType.RangeColumn
                                ' Odd bits get shades of blue and even bits shades of orange-red,
                                ' so neighbouring bands differ. Bit 7 gives (0,112,216) and bit 6
                                ' gives (192,60,0).
                                If (bitcnt And 1) = 1 Then
                                    stackedChart.Series(cnt + bitcnt + digitalSeriesNrOffset).Color = Color.FromArgb(255, 0, bitcnt * 16, bitcnt * 24 + 48)
                                    stackedChart.Series(cnt + bitcnt + digitalSeriesNrOffset).BorderColor = Color.FromArgb(255, 0, bitcnt * 16, bitcnt * 24 + 48)
                                Else
                                    stackedChart.Series(cnt + bitcnt + digitalSeriesNrOffset).Color = Color.FromArgb(255, bitcnt * 16 + 96, bitcnt * 10, 0)
                                    stackedChart.Series(cnt + bitcnt + digitalSeriesNrOffset).BorderColor = Color.FromArgb(255, bitcnt * 16 + 96, bitcnt * 10, 0)
                                End If

                            Next

                            Dim smplCnt As Integer
                            For smplCnt = 0 To samplesRead - 1
                                Dim digitalInOutSample As Integer = GetValueByLabel(stackedChartLabels(cnt), smplCnt)
                                'Add each  bit from sample data to a separate datapoint in chart.Y = 0.8 when bit is set, else 0.05
                                'Do this for every bit in a byte = 8 bits
                                For bitcnt = 0 To 7
                                    Dim yValue As Double = 0
                                    ' Each bit has its own band from bitcnt to bitcnt+1. A set bit
                                    ' draws a bar up to bitcnt+0.8 and a clear bit a thin bar up
                                    ' to bitcnt+0.05. For sample value 5 (bits 0 and 2), bands 0
                                    ' and 2 are tall and the rest thin.
                                    If (digitalInOutSample And (1 << bitcnt)) Then
                                        yValue = 0.8 + bitcnt
                                    Else
                                        yValue = 0.05 + bitcnt
                                    End If
                                    'Add new data point to Series, not setting binding to X and Y value
                                    stackedChart.Series(cnt + bitcnt + digitalSeriesNrOffset).Points.AddXY(smplCnt, New Object() {bitcnt, yValue})
                                Next
                            Next
                            ' Fixing the axis to 0..8 with step 1 keeps the eight bands at the
                            ' same height for every sample, whatever the data.
                            stackedChart.ChartAreas(cnt).AxisY.Minimum = 0
                            stackedChart.ChartAreas(cnt).AxisY.Maximum = 8
                            stackedChart.ChartAreas(cnt).AxisY.Interval = 1
                            stackedChart.ChartAreas(cnt).AxisY.LabelStyle.TruncatedLabels = False
                            stackedChart.ChartAreas(cnt).AxisY.LabelStyle.IsStaggered = False
                            For labelidx As Integer = 0 To 7
                                'Create new label
                                Dim lbl As DataVisualization.Charting.CustomLabel
                                ' Digital outputs take names 15 down to 8 and inputs take names 7
                                ' down to 0. Band 0 is labelled with name 15 or name 7, so the
                                ' names array must hold at least 16 entries.
                                If stackedChartLabels(cnt) = My.Resources.LabelDigitalOut Then
                                    lbl = New DataVisualization.Charting.CustomLabel(labelidx, labelidx + 0.99, digitalNames(15 - labelidx), 0, DataVisualization.Charting.LabelMarkStyle.None)
                                Else
                                    lbl = New DataVisualization.Charting.CustomLabel(labelidx, labelidx + 0.99, digitalNames(7 - labelidx), 0, DataVisualization.Charting.LabelMarkStyle.None)
                                End If
                                'Add new label to axis
                                stackedChart.ChartAreas(cnt).AxisY.CustomLabels.Add(lbl)
                            Next
                            stackedChart.ChartAreas(cnt).AxisY.MajorGrid.LineWidth = 0

                            ' Adding 7 here plus the loop's +1 on cnt moves the next area's first
                            ' series past the eight used by this area.
                            digitalSeriesNrOffset += 7
                        End If

                        stackedChartOffset += stackedChartHeight
                    Next

                    'add the new chart to the panel
                    PanelGraphs.Controls.Add(stackedChart)
                End If
            End If
        Catch ex As Exception
            NewLogMessage("GenerateCharts(): " & ex.Message)
        Finally
            If bFormLoaded Then PanelGraphs.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Moves the alarm marker to event index x_pos_axis and loads that event's analysis data.
    ''' Indices outside the alarm chart's point range are ignored and nothing changes.
    ''' </summary>
    Private Sub SetNewMarkerPosition(ByVal x_pos_axis As Integer)
        Try
            If x_pos_axis >= 0 And x_pos_axis < ChartMetalAlarms.Series(0).Points.Count Then
                selectedMetalX = x_pos_axis
                ' All strip lines are removed from both areas before the same two strip objects
                ' are added back, so only one marker stays visible.
                While (ChartMetalAlarms.ChartAreas(0).AxisX.StripLines.Count > 0)
                    ChartMetalAlarms.ChartAreas(0).AxisX.StripLines.RemoveAt(0)
                End While
                While (ChartMetalAlarms.ChartAreas(1).AxisX.StripLines.Count > 0)
                    ChartMetalAlarms.ChartAreas(1).AxisX.StripLines.RemoveAt(0)
                End While

                ' With zero strip width and a 3-pixel solid border, each strip line draws as a
                ' single vertical line at IntervalOffset.
                stripMetalAmp.BorderWidth = 3
                stripMetalAmp.StripWidth = 0
                stripMetalAmp.BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Solid
                stripMetalAmp.BorderColor = Color.DimGray
                stripMetalAmp.IntervalOffset = x_pos_axis
                stripMetalPhase.BorderWidth = 3
                stripMetalPhase.StripWidth = 0
                stripMetalPhase.BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Solid
                stripMetalPhase.BorderColor = Color.DimGray
                stripMetalPhase.IntervalOffset = x_pos_axis
                ChartMetalAlarms.ChartAreas(0).AxisX.StripLines.Add(stripMetalAmp)
                ChartMetalAlarms.ChartAreas(1).AxisX.StripLines.Add(stripMetalPhase)
                ' Invalidate followed by Update repaints at once, so PostPaint draws the red
                ' marker at the new selectedMetalX before the slower file lookup.
                ChartMetalAlarms.Invalidate()
                ChartMetalAlarms.Update()

                If Not IsNothing(dtMetal) Then
                    If x_pos_axis < dtMetal.Rows.Count Then
                        LabelDateTime.Text = dtMetal.Rows.Item(x_pos_axis).Item("DateTime").ToString
                        ' Amplitude is shown in whole mV from series 0 and phase with two decimals
                        ' from series 1, both at the same index as the table row.
                        LabelAmpPhase.Text = ChartMetalAlarms.Series(0).Points(x_pos_axis).YValues(0).ToString("N0") & " mV / " & ChartMetalAlarms.Series(1).Points(x_pos_axis).YValues(0).ToString("N2") & "°"
                        Dim dt_metal As DateTime = Convert.ToDateTime(dtMetal.Rows.Item(x_pos_axis).Item("DateTime"))
                        Dim classInfo As Integer = 0
                        Dim classComment As String = ""
                        ' The file is looked up by the event's timestamp and selectedDataID. The
                        ' classification and comment returned through classInfo and classComment
                        ' fill the controls.
                        Dim srchString As String = sqlDB.GetAnalysisDataFilename(dt_metal, selectedDataID, classInfo, classComment)
                        If srchString <> "" Then
                            currentADFileName = srchString
                            SetClassificationControls(classInfo, classComment)
                            GenerateCharts()
                        Else
                            TextBoxClassComment.Text = classComment
                            ' An empty result means no file. The classification label only shows
                            ' when the comment equals that exact message.
                            LabelClassification.Visible = classComment = "No analysis data found!"
                            LabelClassification.Text = classComment
                            'Cleanup charts to avoid confusion
                            currentADFileName = ""
                            ' The old chart is disposed and removed so the graphs of the previous
                            ' event are not taken for this one.
                            PanelGraphs.SuspendLayout()
                            If Not IsNothing(stackedChart) Then stackedChart.Dispose()
                            PanelGraphs.Controls.Clear()
                            PanelGraphs.ResumeLayout()
                        End If
                    Else
                        currentADFileName = ""
                    End If
                Else
                    currentADFileName = ""
                End If
            End If
        Catch ex As Exception
            NewLogMessage("SetNewMarkerPosition(): " & ex.Message)
        End Try
    End Sub

    Private Sub ChartMetalAlarms_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ChartMetalAlarms.MouseDoubleClick
        ' PixelPositionToValue returns a Double that is rounded to the nearest index, so a click
        ' at 12.6 selects event 13. Clicks outside the data are rejected by SetNewMarkerPosition.
        Dim x_pos_axis As Integer = ChartMetalAlarms.ChartAreas(0).AxisX.PixelPositionToValue(e.X)
        SetNewMarkerPosition(x_pos_axis)
    End Sub

    Private Sub Main_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)
        Select Case e.KeyCode
            Case Keys.Left
                ' Left stops at index 0. Setting IsInputKey makes the arrow keys count as input
                ' here and not as focus navigation.
                If selectedMetalX > 0 Then
                    SetNewMarkerPosition(selectedMetalX - 1)
                End If
                e.IsInputKey = True
            Case Keys.Right
                ' The upper stop comes from MAX_ANALYSIS_EVENTS; SetNewMarkerPosition still
                ' rejects indices beyond the chart's points.
                If selectedMetalX < MAX_ANALYSIS_EVENTS - 1 Then
                    SetNewMarkerPosition(selectedMetalX + 1)
                End If
                e.IsInputKey = True
        End Select
    End Sub
    Private Sub ChartMetalAlarms_PostPaint(sender As Object, e As DataVisualization.Charting.ChartPaintEventArgs) Handles ChartMetalAlarms.PostPaint
        ' Runs after each chart area is painted and draws a red vertical line over the area's full
        ' Y range at the selected event, alongside the strip-line marker.
        If TypeOf e.ChartElement Is DataVisualization.Charting.ChartArea Then
            Dim ca As DataVisualization.Charting.ChartArea = DirectCast(e.ChartElement, DataVisualization.Charting.ChartArea)
            Dim yMin As Single = CSng(ca.AxisY.ValueToPixelPosition(ca.AxisY.Minimum))
            ' you should make member variables of these, and those can be set when you change the axis extents
            Dim yMax As Single = CSng(ca.AxisY.ValueToPixelPosition(ca.AxisY.Maximum))
            ' you should make member variables of these, and those can be set when you change the axis extents
            Dim xPos As Single = CSng(ca.AxisX.ValueToPixelPosition(selectedMetalX))

            e.ChartGraphics.Graphics.DrawLine(Pens.Red, xPos, yMin, xPos, yMax)
        End If
    End Sub
    ''' <summary>
    ''' Same arrow-key stepping as Main_PreviewKeyDown, for key presses that arrive through the menu
    ''' strip.
    ''' </summary>
    Private Sub MenuStrip1_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs)
        Select Case e.KeyCode
            Case Keys.Left
                If selectedMetalX > 0 Then
                    SetNewMarkerPosition(selectedMetalX - 1)
                End If
                e.IsInputKey = True
            Case Keys.Right
                If selectedMetalX < MAX_ANALYSIS_EVENTS - 1 Then
                    SetNewMarkerPosition(selectedMetalX + 1)
                End If
                e.IsInputKey = True
        End Select
    End Sub
    Private Sub TabControlMain_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles TabControlMain.PreviewKeyDown
        ' Tab control key presses go through the shared handler, so the arrows step events
        ' whichever tab is shown.
        Main_PreviewKeyDown(sender, e)
    End Sub
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The chart is sized from the panel when it is built, so every resize rebuilds it from the
        ' file.
        GenerateCharts()
    End Sub
    Private Sub ComboBoxUnits_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxUnits.SelectedIndexChanged
        If Not IsNothing(ComboBoxUnits.SelectedItem) Then
            ' The unit number is saved to the settings and the file name cleared before the alarm
            ' list is refilled, so the redraw does not reuse a file from the previous unit.
            My.Settings.LastUnitNr = GetSelectedUnitNr()
            currentADFileName = ""
            FillMetalAlarms(My.Settings.LastUnitNr)
            GenerateCharts()
            ' Moving focus to a checkbox means later arrow keys do not change the unit selection.
            CheckBoxRawX.Focus()
        End If
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        GenerateCharts()
        CheckBoxClass0Edit.Focus()
    End Sub
    Private Sub SetClassificationControls(ByVal classInfo As Integer, ByVal comment As String)
        ' Bit n of classInfo maps to checkbox n, so only bits 0 to 9 are shown. classInfo = 5
        ' checks boxes 0 and 2 and sets the label to their two texts, joined with a comma.
        Dim classTypeControl() As CheckBox = {CheckBoxClass0, CheckBoxClass1, CheckBoxClass2, CheckBoxClass3, CheckBoxClass4, CheckBoxClass5, CheckBoxClass6, CheckBoxClass7, CheckBoxClass8, CheckBoxClass9}
        Dim classEditControl() As CheckBox = {CheckBoxClass0Edit, CheckBoxClass1Edit, CheckBoxClass2Edit, CheckBoxClass3Edit, CheckBoxClass4Edit, CheckBoxClass5Edit, CheckBoxClass6Edit, CheckBoxClass7Edit, CheckBoxClass8Edit, CheckBoxClass9Edit}
        Dim classText As String = ""
        currentClassInfo = classInfo
        ' The edit mask is reset before the edit boxes are unchecked. Their CheckedChanged
        ' handlers then only clear bits, so the mask stays 0.
        currentClassEdit = 0
        For lvlcnt = 0 To classTypeControl.Length - 1
            Dim selected As Boolean = (classInfo And (1 << lvlcnt)) <> 0
            classEditControl(lvlcnt).Checked = False 'do not sync editing
            classTypeControl(lvlcnt).Checked = selected
            If selected Then
                If classText.Length > 0 Then classText += ","
                classText += classTypeControl(lvlcnt).Text
            End If
        Next
        ' With no bit set the label is hidden, though its text is still set to "None".
        If classText.Length > 0 Then
            LabelClassification.Visible = True
            LabelClassification.Text = classText
        Else
            LabelClassification.Visible = False
            LabelClassification.Text = "None"
        End If
        TextBoxClassComment.Text = comment
    End Sub
    ''' <summary>
    ''' Each edit checkbox sets or clears its own flag in currentClassEdit, independent of the
    ''' displayed classification. The ten handlers below follow the same pattern.
    ''' </summary>
    Private Sub CheckBoxClass0Edit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxClass0Edit.CheckedChanged
        If DirectCast(sender, CheckBox).Checked Then
            currentClassEdit = currentClassEdit Or CLASS_NORMAL_METAL
        Else
            currentClassEdit = currentClassEdit And Not CLASS_NORMAL_METAL
        End If
    End Sub
    Private Sub CheckBoxClass1Edit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxClass1Edit.CheckedChanged
        If DirectCast(sender, CheckBox).Checked Then
            currentClassEdit = currentClassEdit Or CLASS_MOVING_METAL
        Else
            currentClassEdit = currentClassEdit And Not CLASS_MOVING_METAL
        End If
    End Sub
    Private Sub CheckBoxClass2Edit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxClass2Edit.CheckedChanged
        If DirectCast(sender, CheckBox).Checked Then
            currentClassEdit = currentClassEdit Or CLASS_EM_INTERFERENCE
        Else
            currentClassEdit = currentClassEdit And Not CLASS_EM_INTERFERENCE
        End If
    End Sub
    Private Sub CheckBoxClass3Edit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxClass3Edit.CheckedChanged
        If DirectCast(sender, CheckBox).Checked Then
            currentClassEdit = currentClassEdit Or CLASS_CONTACT_LOOP
        Else
            currentClassEdit = currentClassEdit And Not CLASS_CONTACT_LOOP
        End If
    End Sub
    Private Sub CheckBoxClass4Edit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxClass4Edit.CheckedChanged
        If DirectCast(sender, CheckBox).Checked Then
            currentClassEdit = currentClassEdit Or CLASS_SENSOR_DEFECT
        Else
            currentClassEdit = currentClassEdit And Not CLASS_SENSOR_DEFECT
        End If
    End Sub
    Private Sub CheckBoxClass5Edit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxClass5Edit.CheckedChanged
        If DirectCast(sender, CheckBox).Checked Then
            currentClassEdit = currentClassEdit Or CLASS_VIBRATION_SHOCK
        Else
            currentClassEdit = currentClassEdit And Not CLASS_VIBRATION_SHOCK
        End If
    End Sub
    Private Sub CheckBoxClass6Edit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxClass6Edit.CheckedChanged
        If DirectCast(sender, CheckBox).Checked Then
            currentClassEdit = currentClassEdit Or CLASS_MISSING_GROUND
        Else
            currentClassEdit = currentClassEdit And Not CLASS_MISSING_GROUND
        End If
    End Sub
    Private Sub CheckBoxClass7Edit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxClass7Edit.CheckedChanged
        If DirectCast(sender, CheckBox).Checked Then
            currentClassEdit = currentClassEdit Or CLASS_BELT_CONTAMINATION
        Else
            currentClassEdit = currentClassEdit And Not CLASS_BELT_CONTAMINATION
        End If
    End Sub
    Private Sub CheckBoxClass8Edit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxClass8Edit.CheckedChanged
        If DirectCast(sender, CheckBox).Checked Then
            currentClassEdit = currentClassEdit Or CLASS_DRIFT_PRODUCT
        Else
            currentClassEdit = currentClassEdit And Not CLASS_DRIFT_PRODUCT
        End If
    End Sub
    Private Sub CheckBoxClass9Edit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxClass9Edit.CheckedChanged
        If DirectCast(sender, CheckBox).Checked Then
            currentClassEdit = currentClassEdit Or CLASS_DRIFT_SENSOR
        Else
            currentClassEdit = currentClassEdit And Not CLASS_DRIFT_SENSOR
        End If
    End Sub
    Private Sub ButtonSaveClass_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSaveClass.Click
        ' A negative selectedDataID means no record is selected, and nothing is saved.
        If selectedDataID >= 0 Then
            Dim comment As String = TextBoxClassComment.Text
            ' The comment is cut to its first 1023 characters before storing, and the shown text
            ' is replaced by the cut version.
            If comment.Length > 1023 Then comment = Strings.Left(comment, 1023)
            ' Only the edit flags are written, not the displayed ones. Saving with no edit box
            ' checked stores 0. Checking edit boxes 1 and 3 stores CLASS_MOVING_METAL Or
            ' CLASS_CONTACT_LOOP.
            sqlDB.SetClassification(selectedDataID, currentClassEdit, comment)
            currentClassInfo = currentClassEdit
            currentClassEdit = 0
            ' After saving, the display shows the stored flags and all edit boxes are cleared
            ' again.
            SetClassificationControls(currentClassInfo, comment)
            CheckBoxClass0Edit.Focus()
        End If
    End Sub
    Private Sub NumericUpDownCutOff_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownCutOff.ValueChanged
        ' The cut-off only takes effect on a full rebuild, which reads the file again.
        GenerateCharts()
        CheckBoxClass0Edit.Focus()
    End Sub
    Private Sub ButtonNext_Click(sender As Object, e As EventArgs) Handles ButtonNext.Click
        ' A step of +1 or -1 finds the neighbouring csv file; an empty name means there is none in
        ' that direction and nothing changes.
        Dim nextADFileName = GetNextCSVFileName(currentADFileName, 1)
        If nextADFileName <> "" Then
            currentADFileName = nextADFileName
            ' Without an alarm row behind it, the time shown is the file's last write time, and
            ' amplitude and phase are shown as N/A.
            LabelDateTime.Text = System.IO.File.GetLastWriteTime(currentADFileName).ToString
            LabelAmpPhase.Text = "N/A"
            GenerateCharts()
        End If
    End Sub

    Private Sub ButtonPrev_Click(sender As Object, e As EventArgs) Handles ButtonPrev.Click
        Dim prevADFileName = GetNextCSVFileName(currentADFileName, -1)
        If prevADFileName <> "" Then
            currentADFileName = prevADFileName
            LabelDateTime.Text = System.IO.File.GetLastWriteTime(currentADFileName).ToString
            LabelAmpPhase.Text = "N/A"
            GenerateCharts()
        End If
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Stopping the timer while the form closes keeps tick handlers from running against
        ' controls that are being disposed.
        Timer1.Enabled = False
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Any csv file can be opened by hand. As with Next and Previous, the time shown is the
        ' file's timestamp and there is no amplitude or phase.
        Dim ofdCsv As OpenFileDialog = New OpenFileDialog()
        ofdCsv.Filter = "csv file (*.csv)|*.csv"
        ofdCsv.RestoreDirectory = True
        ofdCsv.Multiselect = False
        If ofdCsv.ShowDialog() = DialogResult.OK Then
            currentADFileName = ofdCsv.FileName
            LabelDateTime.Text = FileDateTime(currentADFileName).ToString
            LabelAmpPhase.Text = "N/A"
            GenerateCharts()
        End If
        ' The dialog is disposed whether or not a file was chosen.
        ofdCsv.Dispose()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The base Dispose runs in Finally, so it runs even if disposing the designer
            ' components throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
