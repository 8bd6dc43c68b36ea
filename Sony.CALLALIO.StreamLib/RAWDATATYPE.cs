namespace Sony.CALLALIO.StreamLib
{
    /// <summary>
    /// Raw data grouping; a GOP groups several frames, a single frame is one.
    /// </summary>
    public enum RAWDATATYPE
    {
        RDT_FRAME,  // per frame
        RDT_GOP     // per GOP (from I frame to the end of P frame)
    }
}
