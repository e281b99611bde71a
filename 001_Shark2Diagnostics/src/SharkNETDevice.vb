''' <summary>
''' Holds the settings of one unit as a plain record: number, type, 64-bit UID, name, description,
''' serial port and baud rate, UnitActive, database name, AnalysisDataSend and image directory. Each
''' property only reads or writes its private backing field with no checks, so any value, including
''' Nothing strings, is stored as given. The constructor takes all eleven values and assigns them
''' through the properties. UnitActive and AnalysisDataSend are Integers, so they are written to and
''' read back from the text and binary files of SharkNETDevices as numbers.
''' </summary>
Public Class SharkNETDevice

    Public Property UnitNr As Integer
        Get
            Return _UnitNr
        End Get
        Set(value As Integer)
            _UnitNr = value
        End Set
    End Property
    Public Property UnitType As Integer
        Get
            Return _UnitType
        End Get
        Set(value As Integer)
            _UnitType = value
        End Set
    End Property
    ''' <summary>
    ''' UID is the only 64-bit member: the text loader parses it with Convert.ToInt64, and the
    ''' binary format stores it as 8 bytes between UnitType and UnitName.
    ''' </summary>
    Public Property UID As Int64
        Get
            Return _UID
        End Get
        Set(value As Int64)
            _UID = value
        End Set
    End Property
    Public Property UnitName As String
        Get
            Return _UnitName
        End Get
        Set(value As String)
            _UnitName = value
        End Set
    End Property
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property
    Public Property ComPort As Integer
        Get
            Return _ComPort
        End Get
        Set(value As Integer)
            _ComPort = value
        End Set
    End Property
    Public Property BaudRate As Integer
        Get
            Return _BaudRate
        End Get
        Set(value As Integer)
            _BaudRate = value
        End Set
    End Property
    Public Property UnitActive As Integer
        Get
            Return _UnitActive
        End Get
        Set(value As Integer)
            _UnitActive = value
        End Set
    End Property

    Public Property DatabaseName As String
        Get
            Return _DatabaseName
        End Get
        Set(value As String)
            _DatabaseName = value
        End Set
    End Property

    Public Property AnalysisDataSend As Integer
        Get
            Return _AnalysisDataSend
        End Get
        Set(value As Integer)
            _AnalysisDataSend = value
        End Set
    End Property


    Public Property ImageDirectory As String
        Get
            Return _ImageDirectory
        End Get
        Set(value As String)
            _ImageDirectory = value
        End Set
    End Property


    ''' <summary>
    ''' The parameter order here is the column order used everywhere else, since both savers and
    ''' both loaders pass fields in exactly this sequence; reordering parameters would silently swap
    ''' values of the same type, for example ComPort and BaudRate.
    ''' </summary>
    Public Sub New(ByVal UnitNr As Integer, ByVal UnitType As Integer, ByVal UID As Int64, _
                                 ByVal UnitName As String, ByVal Description As String, ByVal ComPort As Integer, _
                                 ByVal BaudRate As Integer, ByVal UnitActive As Integer, ByVal DatabaseName As String, _
                                 ByVal AnalysisDataSend As Integer, ByVal ImageDirectory As String)

        Me.UnitNr = UnitNr
        Me.UnitType = UnitType
        Me.UID = UID
        Me.UnitName = UnitName
        Me.Description = Description
        Me.ComPort = ComPort
        Me.BaudRate = BaudRate
        Me.UnitActive = UnitActive
        Me.DatabaseName = DatabaseName
        Me.AnalysisDataSend = AnalysisDataSend
        Me.ImageDirectory = ImageDirectory


    End Sub

    Private _UnitNr As Integer
    Private _UnitType As Integer
    Private _UID As Int64
    Private _UnitName As String
    Private _Description As String
    Private _ComPort As Integer
    Private _BaudRate As Integer
    Private _UnitActive As Integer
    Private _DatabaseName As String
    Private _AnalysisDataSend As Integer
    Private _ImageDirectory As String

End Class
'Namespace end
