''' <summary>
''' Keeps an ordered list of SharkNETDevice entries, saves it to a semicolon-separated text file or
''' a length-prefixed binary file, and can mirror it into a DataGridView. New entries are appended
''' only through Add, which builds a device and adds it to the list; lookups by unit number scan
''' from the front and stop at the first match. Load always clears the list before reading, then
''' picks the binary or text reader by FileMode, and the text path first has to pass CheckFile. The
''' overloads without a file name combine SharkNETPath with the public default file names and refill
''' the grid afterwards when one is passed.
''' </summary>
Public Class SharkNETDevices

    ' ****************************************************************************************************************
    '
    ' Methods
    '
    ' ****************************************************************************************************************
#Region "Methods"
    Public Sub New()
        ' Nothing yet
    End Sub
#End Region


    ' ****************************************************************************************************************
    '
    ' Fields
    '
    ' ****************************************************************************************************************
#Region "Public Fields"
    ''' <summary>
    ''' Insertion order is kept and becomes the row order in saved files and in the grid; nothing
    ''' prevents two entries with the same UnitNr.
    ''' </summary>
    Private DeviceList As New List(Of SharkNETDevice)
    ''' <summary>
    ''' These fields are public and writable, so changing them changes which files the Save and Load
    ''' overloads without a file name use under SharkNETPath.
    ''' </summary>
    Public DEFAULT_BIN_FILENAME As String = "devices.bin"
    Public DEFAULT_CSV_FILENAME As String = "devices.csv"
    ''' <summary>
    ''' Throws ArgumentOutOfRangeException when index is outside 0 to Count - 1.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer)
        DeviceList.RemoveAt(index)
    End Sub

    Public Sub RemoveUnit(ByVal UnitNr As Integer)
        ' The limit Count - 1 is evaluated once, so Exit For after a removal is what keeps i from
        ' running past the shortened list; it also means only the first entry with this UnitNr is
        ' removed.
        For i = 0 To Count - 1
            ' If unit exists then remove
            If Item(i).UnitNr = UnitNr Then
                Remove(i)
                Exit For
            End If
        Next
    End Sub

    Public Sub Clear()
        DeviceList.Clear()
    End Sub

    Public Enum FileMode
        TextFile = 0
        BinaryFile = 1
    End Enum

    Public ReadOnly Property Count As Integer
        Get
            Count = DeviceList.Count
        End Get

    End Property


    ''' <summary>
    ''' Default property, so devices(i) reads or replaces the entry at i; the setter swaps the
    ''' object in place without looking at its UnitNr.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As SharkNETDevice
        Get
            Item = DeviceList(index)
        End Get
        Set(ByVal entry As SharkNETDevice)
            DeviceList(index) = entry
        End Set
    End Property
    ''' <summary>
    ''' Unit Name zur UnitNr aus MCPCD ermitteln
    ''' </summary>
    ''' <param name="UnitNr">Die Unit Nr der eingesteckten Unit</param>
    ''' <returns>Den individuell vergebenen einmaligen Unit Name, if not found empty string</returns>
    Public Function GetUnitName(ByVal UnitNr As Integer) As String

        ' With no match or an empty list the result stays String.Empty, so a caller cannot tell a
        ' missing unit from one whose name is empty.
        GetUnitName = String.Empty
        For n = 0 To Count - 1
            If Item(n).UnitNr = UnitNr Then
                GetUnitName = Item(n).UnitName
                Exit For
            End If
        Next

    End Function


#End Region


    ' ****************************************************************************************************************
    '
    ' Filehandling and GUI
    '
    ' ****************************************************************************************************************
#Region " Properties and Methods for filehandling and diplaying in the GUI "
    Public ReadOnly Property SharkNETPath() As String
        Get
            ' GetEnvironmentVariable returns Nothing when the variable is unset, and Nothing & "\"
            ' is just "\", so the default files then resolve against the root of the current
            ' drive.
            Return Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") & "\"
        End Get
    End Property


    ''' <summary>
    ''' A FileMode value other than the two members writes nothing, but the grid is still refilled
    ''' when one is given.
    ''' </summary>
    Public Sub Save(ByVal fm As FileMode, Optional ByVal dgv As DataGridView = Nothing)

        Dim pathName As String = Me.SharkNETPath

        If FileMode.BinaryFile = fm Then
            SaveBinaryFile(pathName & DEFAULT_BIN_FILENAME)
        ElseIf FileMode.TextFile = fm Then
            SaveTextFile(pathName & DEFAULT_CSV_FILENAME)
        End If

        If Not dgv Is Nothing Then
            Me.FillDataGridView(dgv)
        End If


    End Sub

    ''' <summary>
    ''' Same dispatch as above with a caller-chosen path and no grid refresh.
    ''' </summary>
    Public Sub Save(ByVal fileName As String, ByVal fm As FileMode)
        If FileMode.BinaryFile = fm Then
            SaveBinaryFile(fileName)
        ElseIf FileMode.TextFile = fm Then
            SaveTextFile(fileName)
        End If
    End Sub

    Public Sub Load(ByVal fm As FileMode, Optional ByVal dgv As DataGridView = Nothing)
        Dim pathname As String = Me.SharkNETPath

        ' Clearing first means a missing file, a rejected text header or an unknown mode all leave
        ' the collection empty instead of keeping the old entries.
        Me.Clear()

        If FileMode.BinaryFile = fm Then
            LoadBinaryFile(pathname & DEFAULT_BIN_FILENAME)
        ElseIf FileMode.TextFile = fm Then
            ' The binary branch reads without any header check; the text branch loads only when
            ' CheckFile finds the header line.
            If CheckFile(pathname & DEFAULT_CSV_FILENAME) Then
                LoadTextFile(pathname & DEFAULT_CSV_FILENAME)
            End If
        End If

        If Not dgv Is Nothing Then
            Me.FillDataGridView(dgv)
        End If
    End Sub


    ''' <summary>
    ''' Same as above with an explicit path; any grid must be refreshed by the caller.
    ''' </summary>
    Public Sub Load(ByVal fileName As String, ByVal fm As FileMode)
        Me.Clear()

        If FileMode.BinaryFile = fm Then
            LoadBinaryFile(fileName)
        ElseIf FileMode.TextFile = fm Then
            If CheckFile(fileName) Then
                LoadTextFile(fileName)
            End If
        End If
    End Sub


    Private Sub LoadTextFile(ByVal FileName As String)
        Dim sep As Char = ";"c

        If System.IO.File.Exists(FileName) Then
            Using sr As New System.IO.StreamReader(FileName)
                Dim isFirstLine As Boolean = True
                Dim isOwnFormat As Boolean = True
                While sr.Peek >= 0
                    Dim sepLine As Boolean = False
                    Dim tmpLine As String = sr.ReadLine

                    'First line needs to be Sep=; or Sep=, so please verify
                    If (isFirstLine) Then
                        If (tmpLine.StartsWith("Sep=")) Then
                            Dim s() = tmpLine.Split("="c)
                            If (s.Length > 1) Then
                                If (s(0).Equals("Sep")) Then
                                    If (s(1).Length > 0) Then
                                        ' Only the first character after the '=' is used, so
                                        ' "Sep=," switches to commas; a bare "Sep=" leaves ';' and
                                        ' sepLine False, and then that line and the next one are
                                        ' both skipped.
                                        sep = s(1)(0)
                                        sepLine = True
                                    End If
                                End If
                            End If
                        Else
                            isFirstLine = False
                        End If
                    End If

                    If (Not sepLine And Not isOwnFormat) Then
                        Dim strVal() As String = tmpLine.Split(sep)
                        ' Rows with fewer than 11 fields, such as blank lines, are ignored and
                        ' extra fields are dropped; a non-numeric value in a numeric column makes
                        ' Convert throw FormatException, which is not caught here and ends the
                        ' load with the rows read so far.
                        If strVal.Length > 10 Then
                            Add(Convert.ToInt32(strVal(0)), Convert.ToInt32(strVal(1)), Convert.ToInt64(strVal(2)), strVal(3), strVal(4), _
                                Convert.ToInt32(strVal(5)), Convert.ToInt32(strVal(6)), Convert.ToInt32(strVal(7)), strVal(8), _
                                Convert.ToInt32(strVal(9)), strVal(10))
                        End If

                    End If
                    If (Not isFirstLine) Then
                        isOwnFormat = False
                    End If
                    isFirstLine = False


                End While
            End Using
        End If
    End Sub

    Private Sub SaveTextFile(ByVal FileName As String)
        Dim sep As Char = ";"c
        Using writer As New System.IO.StreamWriter(FileName)

            ' The Sep line and the header are what LoadTextFile skips and CheckFile looks for, so
            ' both must keep this form and order.
            writer.WriteLine("Sep=" & sep)

            writer.WriteLine("UnitNr" & sep & "UnitType" & sep & "UID" & sep & "UnitName" & sep & "Description" & sep & "ComPort" & sep & "BaudRate" & sep & "UnitActive" & sep & "DatabaseName" & sep & "AnalysisDataSend" & sep & "ImageDirectory")

            For Each Device In DeviceList
                writer.Write(Device.UnitNr)
                writer.Write(sep)
                writer.Write(Device.UnitType)
                writer.Write(sep)
                writer.Write(Device.UID)
                writer.Write(sep)
                writer.Write(Device.UnitName)
                writer.Write(sep)
                writer.Write(Device.Description)
                writer.Write(sep)
                writer.Write(Device.ComPort)
                writer.Write(sep)
                writer.Write(Device.BaudRate)
                writer.Write(sep)
                writer.Write(Device.UnitActive)
                writer.Write(sep)
                writer.Write(Device.DatabaseName)
                writer.Write(sep)
                writer.Write(Device.AnalysisDataSend)
                writer.Write(sep)
                writer.Write(Device.ImageDirectory)
                ' vbCrLf ends each row explicitly; field values are written as they are, without
                ' quoting.
                writer.Write(vbCrLf)
            Next
        End Using
    End Sub

    ' Binärfile

    Private Sub LoadBinaryFile(ByVal fileName As String)

        ' Records carry no count or header, so the loop reads whole records until the stream
        ' position reaches the file length and relies on the field order of SaveBinaryFile; a
        ' truncated file makes a Read call throw EndOfStreamException.
        If System.IO.File.Exists(fileName) Then
            Using br As New System.IO.BinaryReader(System.IO.File.Open(fileName, IO.FileMode.Open))
                Dim begin As Long = br.BaseStream.Position
                Dim endPosi As Long = br.BaseStream.Length
                While (begin < endPosi)
                    ' VB evaluates arguments left to right, so the eleven reads happen in the same
                    ' order as the writes in SaveBinaryFile.
                    Add(br.ReadInt32, br.ReadInt32, br.ReadInt64, br.ReadString, br.ReadString, br.ReadInt32, br.ReadInt32, br.ReadInt32, br.ReadString, br.ReadInt32, br.ReadString)
                    begin = br.BaseStream.Position
                End While
            End Using
        End If
    End Sub

    Private Sub SaveBinaryFile(ByVal fileName As String)
        ' IO.FileMode.Create overwrites an existing file; BinaryWriter writes strings
        ' length-prefixed, as ReadString expects, Integers as 4 bytes and UID as 8.
        Using bw As New System.IO.BinaryWriter(System.IO.File.Open(fileName, IO.FileMode.Create))
            For Each Device In DeviceList
                bw.Write(Device.UnitNr)
                bw.Write(Device.UnitType)
                bw.Write(Device.UID)
                bw.Write(Device.UnitName)
                bw.Write(Device.Description)
                bw.Write(Device.ComPort)
                bw.Write(Device.BaudRate)
                bw.Write(Device.UnitActive)
                bw.Write(Device.DatabaseName)
                bw.Write(Device.AnalysisDataSend)
                bw.Write(Device.ImageDirectory)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Returns True when the semicolon header, after trimming, appears within the first three
    ''' lines, and also when the file does not exist, in which case LoadTextFile does nothing. A
    ''' file whose header uses another separator, even after a matching Sep= line, is rejected here
    ''' although LoadTextFile could read it.
    ''' </summary>
    Public Function CheckFile(ByVal FileName As String) As Boolean
        Dim isTrue As Boolean = False
        Dim sep As Char = ";"c
        Dim titleLine As String = "UnitNr" & sep & "UnitType" & sep & "UID" & sep & "UnitName" & sep & "Description" & sep & "ComPort" & sep & "BaudRate" & sep & "UnitActive" & sep & "DatabaseName" & sep & "AnalysisDataSend" & sep & "ImageDirectory"

        If System.IO.File.Exists(FileName) Then
            Using sr As New System.IO.StreamReader(FileName)
                Dim i As Integer = 0
                While sr.Peek >= 0
                    Dim strLine As String = sr.ReadLine
                    i += 1

                    If (titleLine.Trim().Equals(strLine.Trim())) Then
                        isTrue = True
                        Exit While
                    End If

                    ' Stopping after the third line is enough to cover an optional Sep line
                    ' followed by the header.
                    If (i > 2) Then
                        Exit While
                    End If
                End While

            End Using


        Else
            isTrue = True
        End If
        Return isTrue
    End Function


#End Region


    ' --------------------------------------- PRIVATE INTERFACE ----------------------------------------------------------------'

#Region "Private"
    Private Sub AddDevice(ByVal dev As SharkNETDevice)
        DeviceList.Add(dev)
    End Sub

    Private Function CreateDevice(ByVal UnitNr As Integer, ByVal UnitType As Integer, ByVal UID As Int64, _
                                  ByVal UnitName As String, ByVal Description As String, ByVal ComPort As Integer, _
                                  ByVal BaudRate As Integer, ByVal UnitActive As Integer, ByVal DatabaseName As String, _
                                  ByVal AnalysisDataSend As Integer, ByVal ImageDirectory As String) As SharkNETDevice

        Return New SharkNETDevice(UnitNr, UnitType, UID, UnitName, Description, ComPort, BaudRate, UnitActive, DatabaseName, AnalysisDataSend, ImageDirectory)

    End Function
#End Region


    ' --------------------------------------- PUBLIC INTERFACE ----------------------------------------------------------------'

#Region "Public"

    ''' <summary>
    ''' The entry passes through CreateDevice and AddDevice with no validation or duplicate check on
    ''' the way.
    ''' </summary>
    Public Sub Add(ByVal UnitNr As Integer, ByVal UnitType As Integer, ByVal UID As Int64, _
                                  ByVal UnitName As String, ByVal Description As String, ByVal ComPort As Integer, _
                                  ByVal BaudRate As Integer, ByVal UnitActive As Integer, ByVal DatabaseName As String, _
                                  ByVal AnalysisDataSend As Integer, ByVal ImageDirectory As String)


        Me.AddDevice(Me.CreateDevice(UnitNr, UnitType, UID, UnitName, Description, ComPort, BaudRate, UnitActive, DatabaseName, AnalysisDataSend, ImageDirectory))
    End Sub

    ''' <summary>
    ''' Setting DataSource to Nothing first lets the rows be cleared and added by hand. Cells are
    ''' addressed by column names that must exist in the passed grid; UID and ImageDirectory are not
    ''' shown, and AnalysisDataSend goes into the DiagnosticActiv column.
    ''' </summary>
    Public Sub FillDataGridView(ByVal dgv As DataGridView)
        Try
            dgv.DataSource = Nothing
            dgv.Rows.Clear()

            For i = 0 To Count - 1
                Dim index As Integer = dgv.Rows.Add

                dgv.Rows(index).Cells("dataGridViewTextBoxColumn13").Value = Item(i).UnitNr
                dgv.Rows(index).Cells("dataGridViewTextBoxColumn14").Value = Item(i).UnitName
                dgv.Rows(index).Cells("dataGridViewTextBoxColumn15").Value = Item(i).Description
                dgv.Rows(index).Cells("dataGridViewTextBoxColumn17").Value = Item(i).ComPort
                dgv.Rows(index).Cells("dataGridViewTextBoxColumn18").Value = Item(i).BaudRate
                dgv.Rows(index).Cells("dataGridViewTextBoxColumn16").Value = Item(i).UnitType
                dgv.Rows(index).Cells("UnitActive").Value = Item(i).UnitActive
                dgv.Rows(index).Cells("DatabaseName").Value = Item(i).DatabaseName
                dgv.Rows(index).Cells("DiagnosticActiv").Value = Item(i).AnalysisDataSend

            Next i
            dgv.Refresh()


        Catch
            ' Any failure, such as a missing column name, is swallowed and leaves the grid empty
            ' instead of half filled.
            dgv.Rows.Clear()
        End Try

    End Sub
#End Region


End Class

'Namespace end
