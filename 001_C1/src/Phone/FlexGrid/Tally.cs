/*
 * Computes one aggregate statistic over a grid cell range in a single pass. Each valid cell that
 * the grid includes in aggregates is normalized and converted to decimal, by type conversion or
 * culture-aware parsing. Each converted value is folded into count, sum, sum of squares, minimum
 * and maximum, and the requested statistic is derived from these.
 */
using System;
using System.Globalization;

namespace C1.Phone.FlexGrid
{
	internal static class Tally
	{
		// calculate a range with a certain aggregate
		internal static decimal GetValue(C1FlexGrid grid, Aggregate agg, CellRange rng)
		{
			decimal min = 0, max = 0, count = 0, sum = 0, sum2 = 0;

			// enumerate range
			foreach (CellRange r in rng.Cells)
			{
				// check that the range and the cell it refers are valid
				if (grid.IsRangeValid(r) &&
					grid.IncludeInAggregate(grid.Rows[r.Row], grid.Columns[r.Column]))
				{
					// get cell value (bail if it's not numeric)
					object v = grid[r.Row, r.Column];
					// Empty strings and dates are skipped, while booleans count as 1 or 0, so
					// true, false, true sums to 2.
					if (Object.Equals(v, string.Empty)) v = null;
					if (v is bool) v = (bool)v ? 1 : 0;
					if (v is DateTime) v = null;
					if (v != null)
					{
						// apply aggregate
						decimal d = 0;
						bool converted = false;
						CultureInfo ci = C1FlexGrid.GetCultureInfo();
						if (C1FlexGrid.IsNumeric(v.GetType()))
						{
							try
							{
								// A failed conversion is swallowed, and the value's text is parsed
								// instead.
								d = (decimal)Convert.ChangeType(v, typeof(decimal), ci);
								converted = true;
							}
							catch { }
						}
						if (!converted &&
							decimal.TryParse(v.ToString(),
							NumberStyles.Float|NumberStyles.AllowThousands,
							ci, out d))
						{
							converted = true;
						}
						if (converted)
						{
							// The first value seeds min and max, otherwise values 5 and 8 would
							// report a minimum of 0.
							if (count == 0)
							{
								max = min = d;
							}
							sum += d;
							sum2 += d * d;
							if (d < min) min = d;
							if (d > max) max = d;
							count++;
						}
					}
				}
			}

			// calculate value based on aggregate
			decimal avg = count == 0 ? 0 : sum / count;
			switch (agg)
			{
				case Aggregate.Average:
					return avg;
				case Aggregate.Count:
					return count;
				case Aggregate.Maximum:
					return max;
				case Aggregate.Minimum:
					return min;
				case Aggregate.Range:
					return max - min;
				case Aggregate.Sum:
					return sum;
				case Aggregate.VarPop:
					// Mean of squares minus squared mean: values 2 and 4 give 20/2 - 3*3 = 1.
					return count <= 1 ? 0 : sum2 / count - avg * avg;
				case Aggregate.StdPop:
					return count <= 1 ? 0 : (decimal)Math.Sqrt((double)(sum2 / count - avg * avg));
				case Aggregate.Var:
					// Sample variance rescales by count/(count-1): for 2 and 4 that is 1*2/1 = 2.
					return count <= 1 ? 0 : ((sum2 / count - avg * avg) * count / (count - 1));
				case Aggregate.Std:
					return count <= 1 ? 0 : (decimal)Math.Sqrt((double)((sum2 / count - avg * avg) * count / (count - 1)));
			}

			// not supported
			return 0;
		}
	}
}
