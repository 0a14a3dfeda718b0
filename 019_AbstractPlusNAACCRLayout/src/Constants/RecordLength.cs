namespace AbstractPlus.NAACCRLayout.Constants
{
    /// <summary>
    /// Record widths in characters, without any line terminator.
    /// </summary>
    public enum RecordLength
    {
        TypeA = 22824,
        TypeC = 5564,
        TypeI = 3339
    }
}
