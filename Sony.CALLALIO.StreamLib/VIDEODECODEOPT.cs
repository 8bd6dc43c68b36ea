namespace Sony.CALLALIO.StreamLib
{
    public enum VIDEODECODEOPT
    {
        VDO_ALL,
        VDO_I_ONLY
    }
}
