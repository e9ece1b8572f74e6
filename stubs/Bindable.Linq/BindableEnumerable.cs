// Stands in for Bindable LINQ's query operators that the parts call: AsBindable, Concat, OfType,
// Where, Select and Distinct. Each returns a live IBindableCollection that follows its sources.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using Bindable.Linq.Interfaces;

namespace Bindable.Linq
{
    /// <summary>
    /// Each operator wraps a LINQ to Objects query over its inputs in a BindableQuery and passes
    /// those inputs as the sources it listens to; Where and Select compile their expressions once,
    /// when the operator is called.
    /// </summary>
    public static class BindableEnumerable
    {
        public static IBindableCollection<T> AsBindable<T>(this IEnumerable<T> source)
        {
            return source as IBindableCollection<T> ?? new BindableQuery<T>(() => source, source);
        }

        public static IBindableCollection<T> AsBindable<T>(this IEnumerable source)
        {
            return new BindableQuery<T>(() => source.Cast<T>(), source);
        }

        public static IBindableCollection<T> Concat<T>(this IBindableCollection<T> first, IBindableCollection<T> second)
        {
            return new BindableQuery<T>(() => Enumerable.Concat(first, second), first, second);
        }

        /// <summary>Any bindable collection of reference items converts to IBindableCollection&lt;object&gt;.</summary>
        public static IBindableCollection<TResult> OfType<TResult>(this IBindableCollection<object> source)
        {
            return new BindableQuery<TResult>(() => Enumerable.OfType<TResult>(source), source);
        }

        public static IBindableCollection<T> Where<T>(this IBindableCollection<T> source, Expression<Func<T, bool>> predicate)
        {
            var test = predicate.Compile();
            return new BindableQuery<T>(() => Enumerable.Where(source, test), source);
        }

        public static IBindableCollection<TResult> Select<TSource, TResult>(this IBindableCollection<TSource> source, Expression<Func<TSource, TResult>> selector)
        {
            var select = selector.Compile();
            return new BindableQuery<TResult>(() => Enumerable.Select(source, select), source);
        }

        public static IBindableCollection<T> Distinct<T>(this IBindableCollection<T> source)
        {
            return new BindableQuery<T>(() => Enumerable.Distinct(source), source);
        }
    }
}
