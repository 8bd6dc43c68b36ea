namespace Sony.CALLALIO.StreamLib
{
    /// <summary>
    /// The kind of decode image
    /// </summary>
    public enum DECODETYPE
    {
        /// <summary>
        /// Unknown
        /// </summary>
        DCT_UNKNOWN = 0,
        /// <summary>
        /// RGB24
        /// </summary>
        DCT_RGB24,
        /// <summary>
        /// YV12
        /// </summary>
        DCT_YV12,
        /// <summary>
        /// YUY2
        /// </summary>
        DCT_YUY2,
        /// <summary>
        /// UYVY
        /// </summary>
        DCT_UYVY
    }
    #region Drawing
    /// <summary>
    /// Drawing event type
    /// </summary>
    public enum DRAWEVENT
    {
        /// <summary>
        /// Unknown event
        /// </summary>
        DE_UNKNOWN = 0,
        /// <summary>
        /// Start event
        /// </summary>
        DE_START,
        /// <summary>
        /// On moving event
        /// </summary>
        DE_MOVING,
        /// <summary>
        /// Stop event
        /// </summary>
        DE_STOP
    }
    /// <summary>
    /// Drawing object type
    /// </summary>
    public enum DRAWTYPE
    {
        /// <summary>
        /// Unknown
        /// </summary>
        DT_UNKNOWN = 0,
        /// <summary>
        /// Plain
        /// </summary>
        DT_PLAIN,
        /// <summary>
        /// Rectangle
        /// </summary>
        DT_RECTANGLE,
        /// <summary>
        /// Straight line with arrows attached
        /// </summary>
        DT_ARROW,
        /// <summary>
        /// Cross line
        /// </summary>
        DT_CROSSLINE
    }
    #endregion
}
