using System;

namespace C1.Win.C1FlexGrid
{
    /// <summary>
    /// Flags accepted by the <see cref="C1FlexGrid.AutoSize"/> methods.
    /// </summary>
    [Flags]
    public enum AutoSizeFlags
    {
        /// <summary>
        /// None.
        /// </summary>
        None          = 0x0000,   
        /// <summary>
        /// Make all columns the same size.
        /// </summary>
        SameSize      = 0x0001,   
        /// <summary>
        /// Ignore hidden columns/rows.
        /// </summary>
        IgnoreHidden  = 0x0002,   
        /// <summary>
        /// Treat merged cells like ordinary ones (default is to ignore them).
        /// </summary>
        IgnoreMerged  = 0x0004,   
    }
}
