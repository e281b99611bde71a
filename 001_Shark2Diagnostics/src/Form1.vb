' Main diagnostics window for Shark2 units. It loads unit lists from an SQL connection or from
' file data, steps through the analysis CSV files in a folder in write-time order, and parses one
' file into a fixed buffer of analysis entries. Signal and classification choices are held as
' integer bit masks built from the constants below. Log text goes into a shared 16-slot ring
' buffer that any code can write to through NewLogMessage, with or without an instance. Chart,
' wavelet and class-edit fields hold state that is shared across the form's handlers.
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports Accord.Math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One bit per displayable signal, so any set of signals fits in one Integer mask; for example,
    ''' raw X plus speed is &amp;H1 Or &amp;H40 = &amp;H41.
    ''' </summary>
    Private Const SIGNAL_RAW_X As Integer = &H1
    Private Const SIGNAL_RAW_Y As Integer = &H2
    Private Const SIGNAL_LOWPASS_X As Integer = &H4
    Private Const SIGNAL_LOWPASS_Y As Integer = &H8
    Private Const SIGNAL_BANDPASS_X As Integer = &H10
    Private Const SIGNAL_BANDPASS_Y As Integer = &H20
    Private Const SIGNAL_SPEED As Integer = &H40
    Private Const SIGNAL_ADJUST_MICRO_X As Integer = &H80
    Private Const SIGNAL_ADJUST_MICRO_Y As Integer = &H100
    Private Const SIGNAL_ADJUST_FINE_X As Integer = &H200
    Private Const SIGNAL_ADJUST_FINE_Y As Integer = &H400
    Private Const SIGNAL_ADJUST_COARSE_X As Integer = &H800
    Private Const SIGNAL_ADJUST_COARSE_Y As Integer = &H1000
    Private Const SIGNAL_DETECT_M As Integer = &H2000
    Private Const SIGNAL_DIGITAL_OUT As Integer = &H4000
    Private Const SIGNAL_DIGITAL_IN As Integer = &H8000

    ''' <summary>
    ''' Ten classification bits, combined in currentClassInfo; their count matches the ten
    ''' CheckBoxClass0Edit to CheckBoxClass9Edit boxes.
    ''' </summary>
    Private Const CLASS_NORMAL_METAL As Integer = &H1
    Private Const CLASS_MOVING_METAL As Integer = &H2
    Private Const CLASS_EM_INTERFERENCE As Integer = &H4
    Private Const CLASS_CONTACT_LOOP As Integer = &H8
    Private Const CLASS_SENSOR_DEFECT As Integer = &H10
    Private Const CLASS_VIBRATION_SHOCK As Integer = &H20
    Private Const CLASS_MISSING_GROUND As Integer = &H40
    Private Const CLASS_BELT_CONTAMINATION As Integer = &H80
    Private Const CLASS_DRIFT_PRODUCT As Integer = &H100
    Private Const CLASS_DRIFT_SENSOR As Integer = &H200

    ''' <summary>
    ''' Labels are listed in the same order as the SIGNAL_ bits, so entry n goes with bit value 2^n,
    ''' from raw X (&amp;H1, index 0) to digital in (&amp;H8000, index 15).
    ''' </summary>
    Private signalNames() As String = {My.Resources.LabelRawX, My.Resources.LabelRawY, _
                                       My.Resources.LabelLowPassX, My.Resources.LabelLowPassY, _
                                       My.Resources.LabelBandPassX, My.Resources.LabelBandPassY, My.Resources.LabelSpeed, _
                                       My.Resources.LabelAdjustMicroX, My.Resources.LabelAdjustMicroY, My.Resources.LabelAdjustFineX, _
                                       My.Resources.LabelAdjustFineY, My.Resources.LabelAdjustCoarseX, My.Resources.LabelAdjustCoarseY, My.Resources.LabelDetectM, My.Resources.LabelDigitalOut, My.Resources.LabelDigitalIn}


    'log message queue:
    Private Shared logMsgQueue(16) As String
    Private Shared logMsgQstart As Integer = 0
    ''' <summary>
    ''' Slot that the next log message is written to; NewLogMessage keeps it in 0 to 15.
    ''' </summary>
    Private Shared logMsgQend As Integer = 0

    'shark2 data access:
    Public Const MAX_ANALYSIS_EVENTS As Integer = 512
    ''' <summary>
    ''' Upper bound 4096 gives 4097 slots. Each read fills it again from index 0, so only the
    ''' entries counted by ReadAnalysisFileToBuffer come from the latest file.
    ''' </summary>
    Private analysisDataBuffer(4096) As AnalysisDataEntry
    Private SNDev As Sharknet2FilesData
    ''' <summary>
    ''' Unit data comes from here while it reports a live connection, and from SNDev otherwise.
    ''' </summary>
    Private sqlDB As Sharknet2SqlDB
    Private dtMetal As DataTable
    Private dtUnits As DataTable
    Private dtAnalysis As DataTable
    Private bFormLoaded As Boolean = False

    'wavelet analysis things:
    Private DWTdataX() As Double
    Private DWTdataY() As Double
    Private CWTinputX() As Double
    Private CWTinputY() As Double

    'Chart things:
    Private Const MAX_CHARTS As Integer = 16
    Private stackedChart As Chart
    Private stackedChartLegend As Legend

    ''' <summary>
    ''' Arrays are declared with upper bound MAX_CHARTS, so each has 17 slots, indices 0 to 16.
    ''' </summary>
    Private stackedChartArea(MAX_CHARTS) As ChartArea
    ''' <summary>
    ''' Holds twice as many series slots as there are chart areas.
    ''' </summary>
    Private stackedChartSeries(MAX_CHARTS * 2) As Series
    Private stackedChartTitle(MAX_CHARTS) As Title
    Private stackedChartLabels(MAX_CHARTS) As String

    Private currentADFileName As String = ""
    Private selectedMetalX As Integer = 0
    Private selectedDataID As Integer = 0

    ''' <summary>
    ''' VB runs New for each name in this declaration, so the two names get separate StripLine
    ''' objects.
    ''' </summary>
    Private stripMetalAmp, stripMetalPhase As New StripLine

    Public currentClassInfo As Integer = 0 'stores the current class info bits of the current datapoint
    Public currentClassEdit As Integer = 0 'stores teh current adjustment in the GUI, not yet saved

    Private components As System.ComponentModel.IContainer
    Friend WithEvents LabelClassification As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents CheckBoxClass1Edit As CheckBox
    Friend WithEvents CheckBoxClass0Edit As CheckBox
    Friend WithEvents CheckBoxClass9Edit As CheckBox
    Friend WithEvents CheckBoxClass8Edit As CheckBox
    Friend WithEvents CheckBoxClass7Edit As CheckBox
    Friend WithEvents CheckBoxClass6Edit As CheckBox
    Friend WithEvents CheckBoxClass5Edit As CheckBox
    Friend WithEvents CheckBoxClass4Edit As CheckBox
    Friend WithEvents CheckBoxClass3Edit As CheckBox
    Friend WithEvents CheckBoxClass2Edit As CheckBox
    Friend WithEvents TextBoxClassComment As TextBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents dummyCheckBox As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TextBoxLog As TextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents ButtonNext As Button
    Friend WithEvents ButtonPrev As Button

    Public Sub New()
        ' The designer's checked boxes run their handlers inside InitializeComponent; the stored
        ' selection is put back so that InitControls reads what the user chose.
        Dim displaySelection As Integer = My.Settings.DisplaySelection
        InitializeComponent()
        My.Settings.DisplaySelection = displaySelection

        ' Only direct children of these three containers get the handler, so that key presses
        ' reaching them all go to Main_PreviewKeyDown; controls nested deeper are not hooked.
        For Each ctrl As Control In TableLayoutPanel3.Controls
            AddHandler ctrl.PreviewKeyDown, AddressOf Main_PreviewKeyDown
        Next
        For Each ctrl As Control In TableLayoutPanel2.Controls
            AddHandler ctrl.PreviewKeyDown, AddressOf Main_PreviewKeyDown
        Next
        For Each ctrl As Control In PanelConfig.Controls
            AddHandler ctrl.PreviewKeyDown, AddressOf Main_PreviewKeyDown
        Next
    End Sub

    Private Sub FillUnitsSelection()
        Try
            ' With no sqlDB object, the combo box is left as it was.
            If Not IsNothing(sqlDB) Then
                If sqlDB.bSqlConnected Then
                    dtUnits = sqlDB.GetAllShark2Units()
                Else
                    ' Without a live SQL connection, the file-based source supplies the same
                    ' columns (UnitNr, UnitName, Description).
                    dtUnits = SNDev.GetAllShark2Units()
                End If
                If Not IsNothing(dtUnits) Then
                    ComboBoxUnits.Items.Clear()
                    For i As Integer = 0 To dtUnits.Rows.Count - 1
                        Dim row As DataRow = dtUnits.Rows(i)
                        Dim unitNr As Integer = Convert.ToInt32(row("UnitNr"))
                        Dim itemIndex As Integer = ComboBoxUnits.Items.Add("UNIT #" & row("UnitNr").ToString() & " - " & row("UnitName").ToString().Trim() & ", " & row("Description").ToString().Trim())
                        ' Reselects the unit saved in settings. If several rows share that number,
                        ' the last one stays selected.
                        If unitNr = My.Settings.LastUnitNr Then
                            ComboBoxUnits.SelectedIndex = itemIndex
                        End If
                    Next
                    ' Falls back to the first unit when the saved one is not in the list.
                    If IsNothing(ComboBoxUnits.SelectedItem) And ComboBoxUnits.Items.Count > 0 Then
                        ComboBoxUnits.SelectedIndex = 0
                    End If
                End If
            End If
        Catch ex As Exception
            ' A bad row, such as a UnitNr that cannot be converted, ends the loop here and leaves
            ' the list only partly filled.
            NewLogMessage("FillUnitsSelection() : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Compares UTC write times so that local clock changes do not reorder the files; Array.Sort
    ''' then puts them oldest first.
    ''' </summary>
    Private Function CompareFileWriteTime(file1 As IO.FileInfo, file2 As IO.FileInfo) As Integer
        Return file1.LastWriteTimeUtc.CompareTo(file2.LastWriteTimeUtc)
    End Function

    Public Function GetNextCSVFileName(lastCSVFileName As String, direction As Integer) As String
        Dim nextFileName As String = ""
        Dim i As Integer = 0
        Dim foundIndex As Integer = -1
        Try
            Dim dirName As String = IO.Path.GetDirectoryName(lastCSVFileName)
            Dim fileNames() As String
            ' Only the folder of the given file is searched, not its subfolders.
            Dim files() As IO.FileInfo = New IO.DirectoryInfo(dirName).GetFiles("*.csv")
            If files.Count() > 0 Then
                Array.Sort(files, New Comparison(Of IO.FileInfo)(AddressOf CompareFileWriteTime))
                fileNames = New String(files.Count() - 1) {}
                For Each fi As IO.FileInfo In files
                    ' Names are rebuilt from dirName with the system's separator, so they take the
                    ' form of lastCSVFileName; the comparison is case-sensitive.
                    fileNames(i) = IO.Path.Combine(dirName, fi.Name)
                    i += 1
                Next
            Else
                ' With no files found, this list is also empty in practice, and the search below
                ' runs over files.Count() = 0 entries.
                fileNames = IO.Directory.GetFiles(dirName, "*.csv")
            End If
            If fileNames.Length > 0 Then
                ' No early exit, so a later duplicate match would win.
                For i = 0 To files.Count() - 1
                    If fileNames(i) = lastCSVFileName Then
                        foundIndex = i
                    End If
                Next
            End If
            ' Steps through the files with wraparound. With 3 files, index 0 and direction -1
            ' gives -1, which becomes 2; index 2 and direction +1 gives 3, which becomes 0. A
            ' larger step past either end lands on the opposite end, not a modulo position.
            If foundIndex >= 0 Then
                foundIndex += direction
                If foundIndex < 0 Then
                    foundIndex = files.Count() - 1
                End If
                If foundIndex >= files.Count() Then
                    foundIndex = 0
                End If
                nextFileName = fileNames(foundIndex)
            End If
        Catch ex As Exception
        End Try
        ' An empty string means the file was not found or the directory could not be read; the
        ' exception is dropped.
        Return nextFileName
    End Function

    Public Shared Sub NewLogMessage(msgText As String)
        ' Each entry carries its own timestamp to hundredths of a second and ends in CRLF, ready
        ' to append to a text box.
        Dim msg As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.ff") & ": " & msgText & vbCrLf
        logMsgQueue(logMsgQend) = msg
        ' Masking with 15 wraps the index, so 15 + 1 becomes 0. After 16 writes with no reader,
        ' the oldest messages are overwritten.
        logMsgQend = (logMsgQend + 1) And 15
    End Sub

    Private Function ReadAnalysisFileToBuffer(filename As String) As Integer
        Dim entryCount As Integer = 0
        Dim firstLine As Boolean = True
        Try
            If IO.File.Exists(filename) Then
                Dim line As String
                ' Reads line by line until the file ends or every buffer slot is filled.
                Using reader As New IO.StreamReader(filename)
                    Do
                        line = reader.ReadLine()
                        If line IsNot Nothing Then
                            Dim cleanLine As String = ""
                            Dim fields() As String
                            For i As Integer = 0 To line.Length - 1
                                ' Keeps only printable ASCII (codes 32 to 127), which drops tabs,
                                ' stray control characters and non-ASCII text before splitting.
                                If Asc(line(i)) > 31 And Asc(line(i)) < 128 Then
                                    cleanLine &= line(i)
                                End If
                            Next
                            fields = cleanLine.Split(";"c)
                            ' Takes rows with 20 or 21 fields; a 21st field is ignored. The first
                            ' line is always skipped as a header, whatever its field count.
                            If fields.Count() >= 20 And fields.Count() <= 21 And Not firstLine Then
                                analysisDataBuffer(entryCount).dateTime = Convert.ToDateTime(fields(0))
                                analysisDataBuffer(entryCount).unitNr = Convert.ToInt32(fields(1))
                                analysisDataBuffer(entryCount).dataPos = Convert.ToInt32(fields(2))
                                analysisDataBuffer(entryCount).SignalRawX = Convert.ToInt32(fields(3))
                                analysisDataBuffer(entryCount).SignalRawY = Convert.ToInt32(fields(4))
                                analysisDataBuffer(entryCount).SignalLowPassX = Convert.ToInt32(fields(5))
                                analysisDataBuffer(entryCount).SignalLowPassY = Convert.ToInt32(fields(6))
                                analysisDataBuffer(entryCount).SignalBandPassX = Convert.ToInt32(fields(7))
                                analysisDataBuffer(entryCount).SignalBandPassY = Convert.ToInt32(fields(8))
                                analysisDataBuffer(entryCount).DetectM = Convert.ToInt32(fields(9))
                                analysisDataBuffer(entryCount).AdjustMicroX = Convert.ToInt32(fields(10))
                                analysisDataBuffer(entryCount).AdjustMicroY = Convert.ToInt32(fields(11))
                                analysisDataBuffer(entryCount).AdjustFineX = Convert.ToInt32(fields(12))
                                analysisDataBuffer(entryCount).AdjustFineY = Convert.ToInt32(fields(13))
                                analysisDataBuffer(entryCount).AdjustCoarseX = Convert.ToInt32(fields(14))
                                analysisDataBuffer(entryCount).AdjustCoarseY = Convert.ToInt32(fields(15))
                                analysisDataBuffer(entryCount).DigitalInput = Convert.ToInt32(fields(16))
                                analysisDataBuffer(entryCount).DigitalOutput = Convert.ToInt32(fields(17))
                                analysisDataBuffer(entryCount).Speed_mmps = Convert.ToInt32(fields(18))
                                analysisDataBuffer(entryCount).Position_mm = Convert.ToInt32(fields(19))
                                entryCount += 1
                            End If
                            ' Set after any line, so only the very first line of the file counts
                            ' as the header.
                            firstLine = False
                        End If
                    Loop Until line Is Nothing Or entryCount >= analysisDataBuffer.Count()
                End Using
            End If
        Catch ex As Exception
            ' A field that fails to convert, such as a date in a format the current culture does
            ' not read, stops the read here. The entries converted before it are kept and counted.
            NewLogMessage("ReadAnalysisFileToBuffer('" & filename & "'): " & ex.Message)
        End Try
        Return entryCount
    End Function
End Class
