namespace SharkNet2cs
{
    /// <summary>Checkweigher unit types, valued as UnitConfiguration's UNIT_TYPE_* constants 10 to 13.</summary>
    public enum UnitTypes
    {
        FINE = 10,
        TELTEK = 11,
        ECO = 12,
        ECO_x2 = 13
    }

    /// <summary>
    /// CWCommand.msgType values. The FINE frames (SplitMessageFine) and the Teltek lines
    /// (SplitMessageTeltek) number their kinds separately, so values repeat between the two groups.
    /// </summary>
    public enum CWCmdType
    {
        // FINE, ECO, ECO_x2
        MSG_W = 1,
        MSG_A = 2,
        MSG_C = 3,
        // Teltek
        MSG_MODEL = 1,
        MSG_WEIGHT = 2,
        MSG_SEND_MODE = 3,
        MSG_MOTOR_STATUS = 4,
        MSG_PASS_WEIGHT = 5,
        MSG_TARE_WEIGHT = 6,
        MSG_TO1 = 7,
        MSG_TU1 = 8,
        MSG_TU2_MODE = 9,
        MSG_BELT_SPEED = 10,
        MSG_UNDERCNT = 11,
        MSG_OVERCNT = 12,
        MSG_PASSCNT = 13,
        MSG_INVALIDCNT = 14,
        MSG_ACK = 15,
        MSG_PRODNAME = 16,
        MSG_AVGWEIGH = 17,
        MSG_STDDEV = 18,
        MSG_PRODITEM = 19,
        MSG_PRODLISTSIZE = 20,
        MSG_NEWBATCH = 21,
        MSG_BATCHNUMBEROK = 22
    }

    /// <summary>Frame delimiters of the FINE protocol.</summary>
    public enum CWOperations
    {
        STX = 0x02,
        ETX = 0x03
    }

    /// <summary>Unit status values; 0 is the connected, fault-free state.</summary>
    public enum DOLError
    {
        NO_FAULT = 0
    }

    /// <summary>Grades of a weighed product as CWCommand sets them; -2 (metal) has no name here.</summary>
    public enum ClassifyResult
    {
        Invalid = -1,
        Under = 0,
        Okay = 1,
        Over = 2
    }
}
