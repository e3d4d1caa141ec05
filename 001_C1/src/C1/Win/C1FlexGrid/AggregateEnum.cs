namespace C1.Win.C1FlexGrid
{
    /// <summary>
    /// Indicates what aggregate function to apply in a <see cref="CellRange.Aggregate(AggregateEnum)"/> 
    /// or <see cref="C1FlexGrid.AutoSize(int,int,bool,AutoSizeFlags,int,int)"/> method.
    /// </summary>
    public enum AggregateEnum
    {
        /// <summary>
        /// None.
        /// </summary>
        None,
        /// <summary>
        /// Clears the range (no aggregate value).
        /// </summary>
        Clear,
        /// <summary>
        /// Sum of all numeric values in the range.
        /// </summary>
        Sum,
        /// <summary>
        /// Percentage of values in this range against parent value.
        /// </summary>
        Percent,
        /// <summary>
        /// Number of non-empty values in the range.
        /// </summary>
        Count,
        /// <summary>
        /// Average of the numeric values in the range.
        /// </summary>
        Average,
        /// <summary>
        /// Maximum value in the range.
        /// </summary>
        Max,
        /// <summary>
        /// Minimum value in the range.
        /// </summary>
        Min,
        /// <summary>
        /// Estimates the standard deviation of the population represented by the values in the range.
        /// </summary>
        Std,
        /// <summary>
        /// Calculates the variance, based on all of the values in the calculate column.
        /// </summary>
        Var,
        /// <summary>
        /// Calculates the standard deviation using a population standard deviation formula which is standard division squared.
        /// </summary>
        StdPop,
        /// <summary>
        /// Calculates the variance, based on the values in the calculate column interpreted as the entire population.
        /// </summary>
        VarPop,
    }
}
