/*
 * Bit flags that choose which parts of a cell get drawn.
 */
using System;

namespace C1.Win.C1FlexGrid
{
    [Flags]
    public enum DrawCellFlags
    {
        Background = 1,
        Border = 2,
        Content = 4,
        All = 255
    }
}
