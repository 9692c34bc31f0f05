namespace GraphPage
{
    /// <summary>
    /// Event types
    /// </summary>
    public enum EEventTypes
    {
        /// <summary>
        /// Indicates event is foot contact
        /// </summary>
        FootContact = 0,

        /// <summary>
        /// Indicates event is foot off
        /// </summary>
        FootOff = 1,

        /// <summary>
        /// Indicates some other event type
        /// </summary>
        General = 2
    };
}
