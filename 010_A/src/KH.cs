namespace A
{
    /// <summary>
    /// Extends IF with margins and three integers that can be read and written.
    /// </summary>
    internal interface KH : IF
    {
        XH HD { get; }
        /// <summary>
        /// Margins comes from the TelsaNex.Drawing namespace.
        /// </summary>
        TelsaNex.Drawing.Margins ID { get; }
        MN JD { get; }
        DJ KD { get; }
        DJ LD { get; }
        int MD { get; set; }
        int ND { get; set; }
        int OD { get; set; }
    }
}
