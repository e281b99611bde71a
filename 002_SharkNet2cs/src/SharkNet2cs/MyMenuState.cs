namespace SharkNet2cs
{
    /// <summary>
    /// Key codes sent to a Shark-2 unit for its menu keys. They are the bits of the remote screen's click map
    /// (Form1.SettingsHandlers.cs pictureBoxS2Screen_Click): the right key column top to bottom is 32, 64, 128, 8192, 16384 and
    /// 32768 (Enter); the left column's soft keys are 16, 8, 4, 2 (F1..F4) and 1 (F5).
    /// </summary>
    public enum MyMenuState
    {
        mResetRef = 0x0001,
        mNone = 0x0020,
        mNext = 0x0040,
        mCheckNext = 0x0080,
        mIncrement = 0x2000,
        mDecrement = 0x4000,
        mIncPlusDec = mIncrement | mDecrement
    }
}
