Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "AnalysisData"

    ''' <summary>
    ''' AnalysisDataEntry. Struktur, um die Analysedaten für Diagnostics zusammenzufassen
    ''' </summary>
    Public Structure AnalysisDataEntry

        Public dateTime As DateTime

        Public unitNr As Integer

        Public dataPos As Int32     'Position in der Ursprungsdatei (kann eine .db-Datei oder das RAM der UC sein)

        Public SignalRawX As Integer
        Public SignalRawY As Integer        'raw Signal, High-Pass gefiltert

        Public SignalLowPassX As Integer
        Public SignalLowPassY As Integer    'SignalRawX ist nicht gefiltert, SignalLowPassX wird aber schon gefiltert (LowPass-Filter)

        Public SignalBandPassX As Integer
        Public SignalBandPassY As Integer   'SignalBandPassX wird durch LowPass2 und HighPass (low-cut-filter) gefiltert

        Public DetectM As Integer           'Punkt an dem die Objekterkennung das Messzeichen erkannt hat

        Public AdjustMicroX As Integer
        Public AdjustMicroY As Integer
        Public AdjustFineX As Integer
        Public AdjustFineY As Integer       ' Justage auf den Objektlaserpunkt
        Public AdjustCoarseX As Integer
        Public AdjustCoarseY As Integer

        Public DigitalInput As Integer      'Input vom MUX
        Public DigitalOutput As Integer     'Output zum MUX

        Public Speed_mmps As Integer
        Public Position_mm As Integer

        ''' <summary>
        ''' Each quadrant is one bit, 22 to 25, so an entry in quadrant 2 has Flags And
        ''' &amp;H1000000 not zero, and other bits may be set alongside.
        ''' </summary>
        Public Flags As Integer         ' Flags:   
        '                                           0x00400000      Quadrant 0
        '                                           0x00800000      Quadrant 1
        '                                           0x01000000      Quadrant 2
        '                                           0x02000000      Quadrant 3

    End Structure


#End Region

End Class


'*******************************************************************************************
' Mapping des Shark2Units im NETWork
'*******************************************************************************************

#Region "Shark2Units im SharkNET, Meta-Daten"

Public Class Sharknet2FilesData
    Dim parentForm As Form1 = Nothing
    Sub New(ByRef _parentForm As Form1)
        parentForm = _parentForm
    End Sub

    ''' <summary>
    ''' Liefert alle Shark2Units als DataTable zurück
    ''' </summary>
    ''' <returns>DataTable oder Nothing</returns>
    Public Function GetAllShark2Units() As DataTable

        Dim rc As DataTable = Nothing

        ' GetDataTable already logs and returns Nothing itself, so this catch only sees errors
        ' raised outside that call.
        Try
            rc = GetDataTable()

        Catch ex As Exception
            Form1.NewLogMessage("GetAllShark2Units: " & ex.Message)
        End Try
        Return rc
    End Function

    ''' <summary>
    ''' Liefert alle Units vom Sharknet als DataTable zurück
    ''' </summary>
    ''' <returns>DataTable oder Nothing</returns>
    Public Function GetDataTable() As DataTable

        Try
            Dim devices As New SharkNETDevices

            Dim dataTable As DataTable = Nothing

            ' With no device CSV present the result stays Nothing rather than an empty table, so
            ' callers must check for Nothing before reading rows.
            If (System.IO.File.Exists(devices.SharkNETPath & devices.DEFAULT_CSV_FILENAME)) Then
                'Lese alle Devices
                devices.Load(SharkNETDevices.FileMode.TextFile, Nothing)

                'Build a new datatable with the relevant content
                dataTable = New DataTable
                dataTable.Columns.Add("UnitNr", GetType(Integer))
                dataTable.Columns.Add("UnitType", GetType(Integer))
                dataTable.Columns.Add("UID", GetType(Long))
                dataTable.Columns.Add("UnitName", GetType(String))
                dataTable.Columns.Add("Description", GetType(String))

                dataTable.Columns.Add("ComPort", GetType(Integer))
                dataTable.Columns.Add("BaudRate", GetType(Integer))
                dataTable.Columns.Add("UnitActive", GetType(Integer))

                dataTable.Columns.Add("DatabaseName", GetType(String))
                dataTable.Columns.Add("ImageDirectory", GetType(String))
                dataTable.Columns.Add("AnalysisDataSend", GetType(Integer))

                ' Rows keep the device order of the list, and no primary key is set, so a repeated
                ' UnitNr is kept as a separate row.
                For n As Integer = 0 To devices.Count - 1
                    ' Each assignment below converts to the column type, so a device field that
                    ' does not fit raises and ends the whole load.
                    Dim row As DataRow = dataTable.NewRow

                    row("UnitNr") = devices(n).UnitNr
                    row("UnitType") = devices(n).UnitType
                    row("UID") = devices(n).UID
                    row("UnitName") = devices(n).UnitName
                    row("Description") = devices(n).Description

                    row("ComPort") = devices(n).ComPort
                    row("BaudRate") = devices(n).BaudRate
                    row("UnitActive") = devices(n).UnitActive

                    row("DatabaseName") = devices(n).DatabaseName
                    row("ImageDirectory") = devices(n).ImageDirectory
                    row("AnalysisDataSend") = devices(n).AnalysisDataSend
                    dataTable.Rows.Add(row)

                Next
            End If
            Return dataTable
        Catch ex As Exception
            Form1.NewLogMessage("GetDataTable:" & ex.Message)
            ' Any failure, including one device value that does not convert to its column type,
            ' discards all rows gathered so far and gives Nothing, so callers never get a partly
            ' filled table.
            Return Nothing
        End Try
    End Function

End Class

#End Region
