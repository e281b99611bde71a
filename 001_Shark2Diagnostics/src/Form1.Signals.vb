' Drives the form's signal display and analysis: startup wiring, the checkbox mask that chooses
' which signals are charted, a timer that polls for new metal events and empties the log queue,
' the metal-alarm chart, and two wavelet scalogram images. The checkboxes and InitControls share
' one bitmask in My.Settings.DisplaySelection, and every change to it is followed by
' GenerateCharts. Metal alarms are read into dtMetal, and CalculateWaveletTransform uses the row
' at selectedMetalX to choose the amplification set. It then scales two buffered signals and turns
' their spectra into coloured bitmaps through getColorFromWaveLength and factorAdjust. Form1_Load
' must create the database objects and set bFormLoaded before the timer is enabled, because
' Timer1_Tick calls sqlDB.
Option Explicit On

Imports Accord.Math.Wavelets


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a signal label to the matching field of analysisDataBuffer(bufferPos) by comparing it
    ''' with each label resource in turn. A label that matches none of them returns 0 instead of
    ''' raising an error. bufferPos must be a valid index into analysisDataBuffer.
    ''' </summary>
    Private Function GetValueByLabel(ByVal LabelName As String, ByVal bufferPos As Integer) As Integer

        Dim ValReturn As Integer = 0

        If LabelName = My.Resources.LabelRawX Then
            ValReturn = analysisDataBuffer(bufferPos).SignalRawX
        ElseIf LabelName = My.Resources.LabelRawY Then
            ValReturn = analysisDataBuffer(bufferPos).SignalRawY
        ElseIf LabelName = My.Resources.LabelLowPassX Then
            ValReturn = analysisDataBuffer(bufferPos).SignalLowPassX
        ElseIf LabelName = My.Resources.LabelLowPassY Then
            ValReturn = analysisDataBuffer(bufferPos).SignalLowPassY
        ElseIf LabelName = My.Resources.LabelBandPassX Then
            ValReturn = analysisDataBuffer(bufferPos).SignalBandPassX
        ElseIf LabelName = My.Resources.LabelBandPassY Then
            ValReturn = analysisDataBuffer(bufferPos).SignalBandPassY
        ElseIf LabelName = My.Resources.LabelSpeed Then
            ValReturn = analysisDataBuffer(bufferPos).Speed_mmps
        ElseIf LabelName = My.Resources.LabelAdjustMicroX Then
            ValReturn = analysisDataBuffer(bufferPos).AdjustMicroX
        ElseIf LabelName = My.Resources.LabelAdjustMicroY Then
            ValReturn = analysisDataBuffer(bufferPos).AdjustMicroY
        ElseIf LabelName = My.Resources.LabelAdjustFineX Then
            ValReturn = analysisDataBuffer(bufferPos).AdjustFineX
        ElseIf LabelName = My.Resources.LabelAdjustFineY Then
            ValReturn = analysisDataBuffer(bufferPos).AdjustFineY
        ElseIf LabelName = My.Resources.LabelAdjustCoarseX Then
            ValReturn = analysisDataBuffer(bufferPos).AdjustCoarseX
        ElseIf LabelName = My.Resources.LabelAdjustCoarseY Then
            ValReturn = analysisDataBuffer(bufferPos).AdjustCoarseY
        ElseIf LabelName = My.Resources.LabelDigitalOut Then
            ValReturn = analysisDataBuffer(bufferPos).DigitalOutput
        ElseIf LabelName = My.Resources.LabelDigitalIn Then
            ValReturn = analysisDataBuffer(bufferPos).DigitalInput
        ElseIf LabelName = My.Resources.LabelDetectM Then
            ValReturn = analysisDataBuffer(bufferPos).DetectM
        End If
        Return ValReturn

    End Function

    ''' <summary>
    ''' Paints each tab header. The framework raises DrawItem only when the TabControl's DrawMode is
    ''' owner-drawn. The selected tab gets a white fill with blue text; every other tab gets a blue
    ''' fill (ARGB 255,0,86,151) with white text.
    ''' </summary>
    Private Sub TabControlMain_DrawItem(sender As Object, e As DrawItemEventArgs) Handles TabControlMain.DrawItem
        'changes tab text color
        Dim g As Graphics = e.Graphics
        Dim tabText As Brush
        ' e.Index chooses both the page whose text is drawn and the rectangle it is centred in.
        Dim tp As TabPage = TabControlMain.TabPages(e.Index)
        Dim tabBounds As Rectangle = TabControlMain.GetTabRect(e.Index)

        ' Equality with Selected matches only a state that holds exactly that flag.
        If e.State = DrawItemState.Selected Then
            'Draw a different background color, and don't paint a focus rectangle.
            tabText = New SolidBrush(Color.FromArgb(255, 0, 86, 151))
            g.FillRectangle(Brushes.White, e.Bounds)
        Else
            tabText = New SolidBrush(Color.White)
            Dim backBrush As New SolidBrush(Color.FromArgb(255, 0, 86, 151))
            g.FillRectangle(backBrush, e.Bounds)
            backBrush.Dispose()
        End If

        ' Use our own font.
        Dim tabFont As New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.Pixel)

        ' Draw string. Center the text.
        Dim stringFlags As New StringFormat()
        stringFlags.Alignment = StringAlignment.Center
        stringFlags.LineAlignment = StringAlignment.Center
        ' The brush, font and StringFormat are created on every paint and disposed right after
        ' drawing, so repeated repaints do not pile up GDI objects.
        g.DrawString(tp.Text, tabFont, tabText, tabBounds, stringFlags)
        stringFlags.Dispose()
        tabFont.Dispose()
        tabText.Dispose()
    End Sub


    'gets the actual selected unit number
    Private Function GetSelectedUnitNr() As Integer
        ' Returns 0 when there is no units table, the table has no rows, or the lookup throws;
        ' exceptions are logged and not passed on.
        Dim unitNr As Integer = 0
        Try
            If Not IsNothing(dtUnits) Then
                If dtUnits.Rows.Count > 0 Then
                    ' With no combo selection the first row (index 0) is used, so a loaded table
                    ' always yields a unit number.
                    Dim nIdx As Integer = 0
                    If Not IsNothing(ComboBoxUnits.SelectedItem) Then
                        nIdx = ComboBoxUnits.SelectedIndex()
                    End If
                    ' The combo index is used directly as a row index into dtUnits, so the combo
                    ' items must stay in the same order as the table rows.
                    unitNr = Convert.ToInt32(dtUnits.Rows(nIdx)("UnitNr"))
                End If
            End If
        Catch ex As Exception
            NewLogMessage("GetSelectedUnitNr(): " & ex.Message)
        End Try

        Return unitNr
    End Function

    ''' <summary>
    ''' The order matters here. Controls are set first, then the database and file objects are
    ''' created, then units and alarms are filled. bFormLoaded is set only after that, and the timer
    ''' is enabled last so Timer1_Tick never polls before sqlDB exists.
    ''' </summary>
    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        NewLogMessage("Software initializing")

        Dim unitNr As Integer

        ' InitControls runs while sqlDB is still Nothing; the checkbox handlers it triggers call
        ' GenerateCharts before bFormLoaded is True.
        InitControls()

        sqlDB = New Sharknet2SqlDB(".", "SHARKNET2", Me)
        SNDev = New Sharknet2FilesData(Me)

        FillUnitsSelection()
        ' The unit chosen in the freshly filled combo decides which metal alarms are loaded first.
        unitNr = GetSelectedUnitNr()
        FillMetalAlarms(unitNr)

        bFormLoaded = True
        GenerateCharts()

        Timer1.Enabled = True

        NewLogMessage("Software started")
    End Sub

    ''' <summary>
    ''' Rebuilds the tab list with only TabPage1 and TabPage3, then sets each checkbox from its bit
    ''' in the saved DisplaySelection mask.
    ''' </summary>
    Private Sub InitControls()
        'clear tab control and add only used tabs
        TabControlMain.TabPages.Clear()
        TabControlMain.TabPages.Add(TabPage1)
        TabControlMain.TabPages.Add(TabPage3)

        'initialize the check boxes with values from the stored settings
        CheckBoxRawX.Checked = (My.Settings.DisplaySelection And SIGNAL_RAW_X) <> 0
        CheckBoxRawY.Checked = (My.Settings.DisplaySelection And SIGNAL_RAW_Y) <> 0

        CheckBoxLowPassX.Checked = (My.Settings.DisplaySelection And SIGNAL_LOWPASS_X) <> 0
        CheckBoxLowPassY.Checked = (My.Settings.DisplaySelection And SIGNAL_LOWPASS_Y) <> 0

        CheckBoxBandPassX.Checked = (My.Settings.DisplaySelection And SIGNAL_BANDPASS_X) <> 0
        CheckBoxBandPassY.Checked = (My.Settings.DisplaySelection And SIGNAL_BANDPASS_Y) <> 0

        CheckBoxSpeed.Checked = (My.Settings.DisplaySelection And SIGNAL_SPEED) <> 0

        CheckBoxMicAdjX.Checked = (My.Settings.DisplaySelection And SIGNAL_ADJUST_MICRO_X) <> 0
        CheckBoxMicAdjY.Checked = (My.Settings.DisplaySelection And SIGNAL_ADJUST_MICRO_Y) <> 0

        CheckBoxFineAdjX.Checked = (My.Settings.DisplaySelection And SIGNAL_ADJUST_FINE_X) <> 0
        CheckBoxFineAdjY.Checked = (My.Settings.DisplaySelection And SIGNAL_ADJUST_FINE_Y) <> 0

        CheckBoxCoarseAdjX.Checked = (My.Settings.DisplaySelection And SIGNAL_ADJUST_COARSE_X) <> 0
        CheckBoxCoarseAdjY.Checked = (My.Settings.DisplaySelection And SIGNAL_ADJUST_COARSE_Y) <> 0

        CheckBoxDigitalIn.Checked = (My.Settings.DisplaySelection And SIGNAL_DIGITAL_IN) <> 0
        CheckBoxDigitalOut.Checked = (My.Settings.DisplaySelection And SIGNAL_DIGITAL_OUT) <> 0
        CheckBoxDetM.Checked = (My.Settings.DisplaySelection And SIGNAL_DETECT_M) <> 0

        ' Index 1 picks the Mexican-hat wavelet in CalculateWaveletTransform; index 0 would pick
        ' Haar.
        ComboBox1.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' Each checkbox handler sets (Or) or clears (And Not) only its own bit in DisplaySelection,
    ''' leaving the other signals' bits unchanged, then redraws the charts. For example, mask
    ''' &amp;H3 with SIGNAL_RAW_X cleared becomes &amp;H3 And Not SIGNAL_RAW_X.
    ''' </summary>
    Private Sub CheckBoxRawX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxRawX.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_RAW_X
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_RAW_X
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxRawY_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxRawY.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_RAW_Y
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_RAW_Y
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxLowPassX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxLowPassX.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_LOWPASS_X
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_LOWPASS_X
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxLowPassY_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxLowPassY.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_LOWPASS_Y
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_LOWPASS_Y
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxBandPassX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxBandPassX.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_BANDPASS_X
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_BANDPASS_X
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxBandPassY_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxBandPassY.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_BANDPASS_Y
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_BANDPASS_Y
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxSpeed_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxSpeed.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_SPEED
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_SPEED
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxMicAdjX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxMicAdjX.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_ADJUST_MICRO_X
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_ADJUST_MICRO_X
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxMicAdjY_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxMicAdjY.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_ADJUST_MICRO_Y
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_ADJUST_MICRO_Y
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxFineAdjX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxFineAdjX.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_ADJUST_FINE_X
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_ADJUST_FINE_X
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxFineAdjY_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxFineAdjY.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_ADJUST_FINE_Y
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_ADJUST_FINE_Y
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxCoarseAdjX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxCoarseAdjX.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_ADJUST_COARSE_X
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_ADJUST_COARSE_X
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxCoarseAdjY_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxCoarseAdjY.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_ADJUST_COARSE_Y
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_ADJUST_COARSE_Y
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxDigitalOut_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxDigitalOut.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_DIGITAL_OUT
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_DIGITAL_OUT
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxDigitalIn_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxDigitalIn.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_DIGITAL_IN
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_DIGITAL_IN
        End If
        GenerateCharts()
    End Sub

    Private Sub CheckBoxDetM_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBoxDetM.CheckedChanged
        If CType(sender, CheckBox).Checked Then
            My.Settings.DisplaySelection = My.Settings.DisplaySelection Or SIGNAL_DETECT_M
        Else
            My.Settings.DisplaySelection = My.Settings.DisplaySelection And Not SIGNAL_DETECT_M
        End If
        GenerateCharts()
    End Sub

    ''' <summary>
    ''' Counts the set bits among the 32 bits of DisplaySelection; a mask of &amp;H5 gives 2. At Idx
    ''' = 31 the shift gives the sign bit, so that bit is counted too.
    ''' </summary>
    Private Function GetSelectedGraphsCount() As Integer
        Dim GraphsNr As Integer = 0
        For Idx As Integer = 0 To 31
            If My.Settings.DisplaySelection And 1 << Idx Then
                GraphsNr += 1
            End If
        Next
        Return GraphsNr
    End Function
    ''' <summary>
    ''' Same count, but it also writes into graphNames the signalNames entry for each set bit, in
    ''' ascending bit order. graphNames must have room for as many names as there are set bits.
    ''' </summary>
    Private Function GetSelectedGraphsCount(ByRef graphNames As String()) As Integer
        Dim GraphsNr As Integer = 0
        For Idx As Integer = 0 To 31
            If My.Settings.DisplaySelection And 1 << Idx Then
                ' signalNames is indexed by bit position, so bit n of the mask and signalNames(n)
                ' must describe the same signal.
                graphNames(GraphsNr) = signalNames(Idx)
                GraphsNr += 1

            End If
        Next
        Return GraphsNr
    End Function

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick

        ' The save button is enabled only while a class is being edited (non-zero) and the edited
        ' value differs from currentClassInfo.
        ButtonSaveClass.Enabled = (currentClassEdit <> 0) And (currentClassEdit <> currentClassInfo)

        ' bFormLoaded keeps the poll from running before Form1_Load has created sqlDB; a
        ' LastUnitNr of 0 or below disables polling.
        If ((My.Settings.LastUnitNr > 0) And bFormLoaded) Then
            ' Alarms and charts are rebuilt only when the database reports new metal events, not
            ' on every tick.
            If sqlDB.CheckNewMetalEvents(My.Settings.LastUnitNr) Then
                FillMetalAlarms(My.Settings.LastUnitNr)
                GenerateCharts()
            End If
        End If

        ' Empties a 16-slot circular log queue onto the text box, moving logMsgQstart until it
        ' reaches logMsgQend. Masking with 15 wraps the index, so 15 + 1 becomes 0. The queue is
        ' empty when both indexes are equal.
        While logMsgQend <> logMsgQstart
            TextBoxLog.AppendText(logMsgQueue(logMsgQstart))
            logMsgQstart = (logMsgQstart + 1) And 15
        End While

    End Sub


    ''' <summary>
    ''' Fills the two alarm series (0 = amplitude, 1 = phase) with exactly MAX_ANALYSIS_EVENTS
    ''' points. It uses as many database rows as fit and pads the rest, or uses random values when
    ''' no database object exists. It then resets the selected alarm marker to the first point.
    ''' </summary>
    Private Sub FillMetalAlarms(ByRef unitNr As Integer)

        ChartMetalAlarms.Series(0).Points.Clear()
        ChartMetalAlarms.Series(1).Points.Clear()

        If Not IsNothing(sqlDB) Then
            ' dtMetal is kept in a field because CalculateWaveletTransform later reads its SetID
            ' column at selectedMetalX.
            dtMetal = sqlDB.GetMetalAlarms(unitNr)

            If Not IsNothing(dtMetal) Then
                Dim count As Integer = dtMetal.Rows.Count
                ' Rows beyond MAX_ANALYSIS_EVENTS are ignored, so the chart never holds more
                ' points than that.
                If count > MAX_ANALYSIS_EVENTS Then
                    count = MAX_ANALYSIS_EVENTS
                End If

                For Idx As Integer = 0 To count - 1
                    Dim Val As Integer = Convert.ToInt32(dtMetal.Rows(Idx)("Amplitude"))
                    ChartMetalAlarms.Series(0).Points.AddXY(Idx, Val)
                    Dim phase As Single = Convert.ToSingle(dtMetal.Rows(Idx)("Phase"))
                    ' Moves phases into the range -180 to below 180: 270 becomes -90, and 180
                    ' becomes -180.
                    If (phase >= 180.0) Then
                        phase -= 360.0
                    End If
                    ChartMetalAlarms.Series(1).Points.AddXY(Idx, phase)
                Next
                If (count < MAX_ANALYSIS_EVENTS) Then
                    ' Padding points (amplitude 1, phase 0) keep the x-axis the same length
                    ' however many alarms exist.
                    For Idx As Integer = count To MAX_ANALYSIS_EVENTS - 1
                        ChartMetalAlarms.Series(0).Points.AddXY(Idx, 1)
                        ChartMetalAlarms.Series(1).Points.AddXY(Idx, 0)
                    Next
                End If

                ' Resetting the selection to 0 means a refill always moves the marker back to the
                ' first alarm.
                selectedMetalX = 0
                SetNewMarkerPosition(selectedMetalX)
            Else
                ' A Nothing table is reported as N/A when the connection is down; otherwise it is
                ' logged as an empty result.
                If sqlDB.SqlConnected() = False Then
                    LabelAmpPhase.Text = "N/A"
                    LabelDateTime.Text = "N/A"
                Else
                    NewLogMessage("FillMetalAlarms: empty datatable!")
                End If
            End If
        Else
            ' Without a database object the chart gets random values: amplitudes 50 to 2271
            ' (Next(2222) gives 0–2221) and phases -180 to 179.
            Dim rand As New Random
            ChartMetalAlarms.Series(0).Points.Clear()
            ChartMetalAlarms.Series(1).Points.Clear()
            For Idx As Integer = 0 To MAX_ANALYSIS_EVENTS - 1

                ChartMetalAlarms.Series(0).Points.AddXY(Idx, rand.Next(2222) + 50)
                ChartMetalAlarms.Series(1).Points.AddXY(Idx, rand.Next(360) - 180)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Turns a value in 350–780 into an RGB colour with piecewise-linear channel ramps, and returns
    ''' black outside that range. Example: 590 falls in the 580–644 band, so Red = 1 and Green =
    ''' -(590-645)/65 ≈ 0.846. The factor is 1, which gives (255, 216, 0).
    ''' </summary>
    Private Function getColorFromWaveLength(ByVal Wavelength As Integer) As Color


        ' A Gamma of 1 makes the power step in factorAdjust linear.
        Dim Gamma As Double = 1.0
        Dim IntensityMax As Integer = 255

        Dim Factor As Double
        Dim Red As Double
        Dim Green As Double
        Dim Blue As Double

        'wavelength does not work well for this case since lower = bigger
        If (Wavelength >= 350) And (Wavelength <= 439) Then
            Red = -(Wavelength - 440.0) / 90.0
            Green = 0.0
            Blue = 1.0
        ElseIf (Wavelength >= 440) And (Wavelength <= 489) Then
            Red = 0.0
            Green = (Wavelength - 440.0) / 50.0
            Blue = 1.0
        ElseIf (Wavelength >= 490) And (Wavelength <= 509) Then
            Red = 0.0
            Green = 1.0
            Blue = -(Wavelength - 510.0) / 20.0
        ElseIf (Wavelength >= 510) And (Wavelength <= 579) Then
            Red = (Wavelength - 510.0) / 70.0
            Green = 1.0
            Blue = 0.0
        ElseIf (Wavelength >= 580) And (Wavelength <= 644) Then
            Red = 1.0
            Green = -(Wavelength - 645.0) / 65.0
            Blue = 0.0
        ElseIf (Wavelength >= 645) And (Wavelength <= 780) Then
            Red = 1.0
            Green = 0.0
            Blue = 0.0
        Else
            Red = 0.0
            Green = 0.0
            Blue = 0.0
        End If

        ' Let the intensity fall off near the vision limits

        If (Wavelength >= 350) And (Wavelength <= 419) Then
            Factor = 0.3 + 0.7 * (Wavelength - 350.0) / 70.0
        ElseIf (Wavelength >= 420) And (Wavelength <= 700) Then
            Factor = 1.0
        ElseIf (Wavelength >= 701) And (Wavelength <= 780) Then
            Factor = 0.3 + 0.7 * (780.0 - Wavelength) / 80.0
        Else
            Factor = 0.0
        End If

        ' Don't want 0^x = 1 for x <> 0
        Dim R As Integer = factorAdjust(Red, Factor, IntensityMax, Gamma)
        Dim G As Integer = factorAdjust(Green, Factor, IntensityMax, Gamma)
        Dim B As Integer = factorAdjust(Blue, Factor, IntensityMax, Gamma)

        Return Color.FromArgb(R, G, B)
    End Function

    ''' <summary>
    ''' Scales one channel fraction (0 to 1) by the intensity factor and by IntensityMax, raised to
    ''' Gamma. A zero channel returns 0 at once. CInt rounds to the nearest integer, so 255 × 0.846
    ''' ≈ 215.8 becomes 216.
    ''' </summary>
    Private Function factorAdjust(ByVal Color As Double, ByVal Factor As Double, ByVal IntensityMax As Integer, ByVal Gamma As Double) As Integer
        Dim retFactorAdj As Integer
        If Color = 0.0 Then
            retFactorAdj = 0
        Else
            retFactorAdj = CInt(IntensityMax * (Color * Factor) ^ Gamma)
        End If
        Return retFactorAdj
    End Function

    ''' <summary>
    ''' Builds the X and Y scalogram images for the alarm chosen by selectedMetalX. Any exception,
    ''' including an index past the end of analysisDataBuffer, is logged and leaves the old images
    ''' in place.
    ''' </summary>
    Private Sub CalculateWaveletTransform(ByVal dataSamples As Integer)

        Try
            If (dataSamples > 0) Then

                ' With no alarm table or no rows, amplification set 0 is requested.
                Dim setId As Integer = 0


                If Not IsNothing(dtMetal) Then
                    If (dtMetal.Rows.Count > 0) Then
                        setId = Convert.ToInt32(dtMetal.Rows(selectedMetalX)("SetID"))
                    End If
                End If
                Dim amplificationXY As Double() = sqlDB.GetAmplificationXY(setId)

                ' Rounds the sample count up to the next multiple of 16: 100 gives 100 + 12 = 112,
                ' and 96 stays 96. Every sample up to count - 1 is then read from
                ' analysisDataBuffer, so the buffer must hold at least that many entries.
                Dim count As Integer = dataSamples + ((16 - (dataSamples And &HF)) And 15)

                Array.Resize(DWTdataX, count)
                Array.Resize(DWTdataY, count)

                Array.Resize(CWTinputX, count)
                Array.Resize(CWTinputY, count)

                For Idx As Integer = 0 To count - 1
                    ' Uses the signals named at positions 0 and 1 of signalNames as the X and Y
                    ' inputs. Each sample is multiplied by its own amplification factor (element 0
                    ' for X, element 1 for Y).
                    Dim Val As Integer = GetValueByLabel(signalNames(0), Idx)
                    DWTdataX(Idx) = Val * amplificationXY(0)
                    Val = GetValueByLabel(signalNames(1), Idx)
                    DWTdataY(Idx) = Val * amplificationXY(1)
                Next

                ' Copies the scaled samples into the CWT inputs before the Haar passes below,
                ' which rewrite the DWT arrays in place, so the continuous transform sees the
                ' untransformed data.
                Array.Copy(DWTdataX, CWTinputX, DWTdataX.Length)
                Array.Copy(DWTdataY, CWTinputY, DWTdataY.Length)

                For idx As Integer = 0 To 3
                    Haar.FWT(DWTdataX)
                    Haar.FWT(DWTdataY)
                Next


                Dim spectrumX As Double(,)
                Dim spectrumY As Double(,)

                Dim wavelet As New Wavelet

                ' periodRange sets both the number of spectrum rows requested and the bitmap
                ' height; each bitmap is count pixels wide.
                Dim periodRange As Integer = 96
                Dim waveLetSelect As Integer = If(ComboBox1.SelectedIndex = 0, Wavelet.WAVELET_TYPE_HAAR, Wavelet.WAVELET_TYPE_MEXICAN_HAT)
                spectrumX = wavelet.CWT(CWTinputX, periodRange, waveLetSelect)
                spectrumY = wavelet.CWT(CWTinputY, periodRange, waveLetSelect)
                Dim NewBitmapX As Bitmap = New Bitmap(CWTinputX.Length, periodRange)
                Dim NewBitmapY As Bitmap = New Bitmap(CWTinputY.Length, periodRange)

                ' One minimum and maximum is taken across both spectra, so the X and Y images
                ' share the same colour scale.
                Dim min As Double = Double.MaxValue
                Dim max As Double = Double.MinValue

                For idxX As Integer = 0 To CWTinputX.Length - 1
                    For idxY As Integer = 0 To periodRange - 1
                        ' Spectra are indexed (period row, sample column), matching SetPixel(x =
                        ' sample, y = period).
                        If spectrumX(idxY, idxX) < min Then
                            min = spectrumX(idxY, idxX)
                        End If
                        If spectrumX(idxY, idxX) > max Then
                            max = spectrumX(idxY, idxX)
                        End If
                    Next
                Next

                For idxX As Integer = 0 To CWTinputY.Length - 1
                    For idxY As Integer = 0 To periodRange - 1
                        If spectrumY(idxY, idxX) < min Then
                            min = spectrumY(idxY, idxX)
                        End If
                        If spectrumY(idxY, idxX) > max Then
                            max = spectrumY(idxY, idxX)
                        End If
                    Next
                Next

                Dim frequencyBase As Double = 440.0
                Dim Alpha As Double = 300.0

                For idxX As Integer = 0 To CWTinputY.Length - 1
                    For idxY As Integer = 0 To periodRange - 1
                        ' Normalize the values
                        Dim valueX As Double = If(max > 1, Alpha * (spectrumX(idxY, idxX) - min) / max, 0)
                        Dim valueY As Double = If(max > 1, Alpha * (spectrumY(idxY, idxX) - min) / max, 0)

                        ' Apply background filter
                        Dim backGroundFiltered As Double = Alpha * (10.0 ^ (NumericUpDownCutOff.Value * 0.1)) 'from dB to value
                        If valueX < backGroundFiltered Then valueX = 0
                        If valueY < backGroundFiltered Then valueY = 0

                        Dim intValX As Integer = Convert.ToInt32(valueX)
                        Dim intValY As Integer = Convert.ToInt32(valueY)
                        ' Adding 440 moves the scaled value into the palette's visible range;
                        ' values that push past 780 come out black.
                        Dim wavelengthFromFrequency As Integer = CInt((frequencyBase + intValX))
                        Dim colorFromWaveLengthX As Color = getColorFromWaveLength(wavelengthFromFrequency)
                        Dim wavelengthFromFrequencyY As Integer = CInt((frequencyBase + intValY))
                        Dim colorFromWaveLengthY As Color = getColorFromWaveLength(wavelengthFromFrequencyY)
                        NewBitmapX.SetPixel(idxX, idxY, colorFromWaveLengthX)
                        NewBitmapY.SetPixel(idxX, idxY, colorFromWaveLengthY)
                    Next
                Next

                ' The previous images are disposed before they are replaced, so each recalculation
                ' frees the old bitmaps.
                If Not IsNothing(PictureBox1.Image) Then PictureBox1.Image.Dispose()
                If Not IsNothing(PictureBox2.Image) Then PictureBox2.Image.Dispose()
                PictureBox1.Image = NewBitmapX
                PictureBox2.Image = NewBitmapY

            End If
        Catch ex As Exception
            NewLogMessage("CalculateWaveletTransform(): " & ex.Message)
        End Try


    End Sub

End Class
