using System;

namespace C1.Win.C1FlexGrid
{
    /// <summary>
    ///  Flags accepted by the <see cref="CellRangeCollection.Clear(ClearFlags, AggregateFlags)"/> method. 
    /// </summary>
    [Flags]
    public enum AggregateFlags
    {
       /// <summary>
        /// Recalculate automatic subtotal cells.
        /// This is the default value.
        /// </summary>
        None            = 0,
        /// <summary>
        /// Skip subtotal nodes.
        /// </summary>
        ExcludeNodes,
        /// <summary> 
        /// Include dates.
        /// </summary>
        AggregateDates      = 0x0002,
    }
}
