/*
 * Extension helpers: counting and reading the fraction digits of a double from its current-culture
 * text, LINQ Except, Intersect and SequenceEqual driven by an equality delegate wrapped in
 * LambdaComparer, a one-pass sample standard deviation, and copying a BitArray into a list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Globalization;

namespace BraveRo.Extentions
{
    /// <summary>
    /// Extension Class Which Extends some Functions
    /// </summary>
    public static class Extensions
    {
        /// <summary>
        /// Splits the current-culture text at the decimal separator, so 12.345 gives "12" and "345"
        /// and returns 3, while whole numbers give one part and return 0.
        /// </summary>
        public static int GetDecimalPlaces(this double value)
        {
            string[] splitted = value.ToString().Split(new string[]
                                                      {
                                                          CultureInfo.CurrentCulture.NumberFormat.
                                                              NumberDecimalSeparator
                                                      },
                                                      StringSplitOptions.None);
            // Exponent text such as "1.5E+20" has a fraction part holding the exponent, so it is
            // reported as 0 places.
            if (splitted.Length == 2 && !splitted[1].Contains("E"))
            {
                string fraction = splitted[1];
                return fraction.Length;
            }

            return 0;
        }
        
        /// <summary>
        /// Reads the digits after the separator as an integer, so leading zeros vanish: 12.05 gives
        /// 5, and only GetDecimalPlaces, which returns 2, tells its scale.
        /// </summary>
        public static long GetFraction(this double value)
        {
            string[] splitted = value.ToString().Split(new string[]
                                                       {
                                                           CultureInfo.CurrentCulture.NumberFormat.
                                                               NumberDecimalSeparator
                                                       },
                                                       StringSplitOptions.None);
            if (splitted.Length == 2 && !splitted[1].Contains("E"))
            {
                string fraction = splitted[1];
                return Int64.Parse(fraction);
            }

            return 0;
        }

        /// <summary>
        /// Each call wraps the delegate in a new LambdaComparer and defers to the matching
        /// Enumerable method, so Except and Intersect stay lazily evaluated.
        /// </summary>
        public static IEnumerable<TSource> Except<TSource>(this IEnumerable<TSource> first, IEnumerable<TSource> second, Func<TSource, TSource, Boolean> comparer)
        {
            return first.Except(second, new LambdaComparer<TSource>(comparer));
        }

        public static IEnumerable<TSource> Intersect<TSource>(this IEnumerable<TSource> first, IEnumerable<TSource> second, Func<TSource, TSource, Boolean> comparer)
        {
            return first.Intersect(second, new LambdaComparer<TSource>(comparer));
        }

        public static Boolean SequenceEqual<TSource>(this IEnumerable<TSource> first, IEnumerable<TSource> second, Func<TSource, TSource, Boolean> comparer)
        {
            return first.SequenceEqual(second, new LambdaComparer<TSource>(comparer));
        }
        
        /// <summary>
        /// Welford's update keeps a running mean and sum of squared deviations in one pass. For 2
        /// and 4, the first step gives mean 2 and sum 0, and the second gives mean 3 and sum 2, so
        /// the result is sqrt(2/1), about 1.414. The n-1 divisor makes this the sample deviation,
        /// and fewer than two values return 0.
        /// </summary>
        public static double StdDev(this IEnumerable<double> values)
        {
          double mean = 0.0;
          double sum = 0.0;
          double stdDev = 0.0;
          int n = 0;
          foreach (double val in values)
          {
            n++;
            double delta = val - mean;
            mean += delta/n;
            sum += delta*(val - mean);
          }
          if (1 < n)
            stdDev = Math.Sqrt(sum/(n-1));

          return stdDev;
        }

        public static double StdDev<TSource>( this IEnumerable<TSource> source, Func<TSource, double> selector )
        {
            // The selector runs lazily, once per element, during the single pass in StdDev.
            return StdDev(source.Select(selector));
        }

        public static List<Boolean> ToList(this System.Collections.BitArray bitArray)
        {
            // Capacity is preset to the bit count, and entries keep the BitArray's index order.
            var list = new List<Boolean>(bitArray.Count);
            for (int i = 0; i < bitArray.Count; i++)
            {
                list.Add(bitArray[i]);
            }

            return list;
        }
    }
}
