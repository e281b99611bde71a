namespace SharkNet2cs
{
    /// <summary>The report kinds AddTranslationParameters builds parameters for.</summary>
    public enum ReportTyp
    {
        Metal,
        UnitEvents,
        Parameter,
        IFS_HACCP,
        Image,
        XRay_IFS_HACCP,
        WideXRay,
        CombiTU,
        Statistics
    }
}
