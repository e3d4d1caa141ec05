/*
 * Builds running totals over cell values one at a time and then reports any aggregate from them.
 * Tally skips null and DBNull and counts every other value for Count. Only values that convert to
 * a non-NaN double go into the sum, the sum of squares, min and max. Value then derives the sum,
 * average, variance and deviation from those totals.
 */
namespace C1.Win.C1FlexGrid
{
	using System;													// DBNull
	using C1.Win.C1FlexGrid.Util;

	//================================================================
	//================================================================
    /// <summary>
    /// Internal-only tally class.
    /// 
    /// Counts only non-null data. 
    /// </summary>
    internal struct GridTally
    {
        double _sum, _sum2, _cnt, _cntAll, _max, _min;
        public void Tally(object data)
        {
            if (data == null || data == System.DBNull.Value) return;

            // This count is taken before the numeric check, so Count includes text that cannot be
            // converted while Average does not.
            _cntAll++;

            double x = Types.CoerceDouble(data);
            if (double.IsNaN(x)) return;

            // The first numeric value seeds min and max. If no number arrives, Max and Min report
            // the default 0.
            if (_cnt == 0)
            {
                _max = _min = x;
            }
            _cnt++;
            _sum += x;
            _sum2 += x * x;
            if (x < _min) _min = x;
            if (x > _max) _max = x;
        }
        public double Value(AggregateEnum function)
        {
            switch (function)
            {
                case AggregateEnum.Sum: return _sum;
                case AggregateEnum.Count: return _cntAll;
                case AggregateEnum.Average: return _cnt != 0 ? _sum / _cnt : 0;
                case AggregateEnum.Max: return _max;
                case AggregateEnum.Min: return _min;
                case AggregateEnum.VarPop: 
                    {
                        if (_cnt <= 1) return 0;
                        double avg = _sum / _cnt;
                        // Population variance is the mean of the squares minus the square of the
                        // mean. For the values 2 and 4: 20/2 - 3*3 = 1.
                        return _sum2 / _cnt - (avg * avg);
                    }
                case AggregateEnum.StdPop: return _cnt <= 1 ? 0 : Math.Sqrt(Value(AggregateEnum.VarPop));
                // Sample variance scales the population variance by n/(n-1). For 2 and 4 that
                // gives 1*2/1 = 2, and Std is its square root.
                case AggregateEnum.Var: return _cnt <= 1 ? 0 : Value(AggregateEnum.VarPop) * _cnt / (_cnt - 1);
                case AggregateEnum.Std: return _cnt <= 1 ? 0 : Math.Sqrt(Value(AggregateEnum.Var));
            }
            return 0;
        }
    }

}
