using System;

namespace C1.Win.C1FlexGrid
{
    /// <summary>
    ///  Flags accepted by the <see cref="CellRangeCollection.Clear(ClearFlags, AggregateFlags)"/> method. 
    /// </summary>
    [Flags]
    public enum ClearFlags
    {
        /// <summary>
        /// Clear content.
        /// </summary>
        Content    = 0x0001,
        /// <summary>
        /// Clear style.
        /// </summary>
        Style      = 0x0002,
        /// <summary>
        /// Clear user data.
        /// </summary>
        UserData   = 0x0004,
        /// <summary>
        /// Clear all.
        /// </summary>
        All        = 0xffff
    }
}
