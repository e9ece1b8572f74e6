using System;
using System.ComponentModel;
using System.Linq.Expressions;
using LogoFX.Infra;
using PelveTro.Utilization;

namespace PelveTro
{
    /// <summary>Extension forms of helpers that 016's view models call on their objects.</summary>
    public static class ObjectExtensions
    {
        /// <summary>The name of the property that the expression reads (() => Prop gives "Prop").</summary>
        public static string GetPropertyName<TProperty>(this object source, Expression<Func<TProperty>> expression)
        {
            var body = expression.Body as MemberExpression ?? (MemberExpression)((UnaryExpression)expression.Body).Operand;
            return body.Member.Name;
        }

        /// <summary>Calls back when the named property of the object changes (BindNotifier.NotifyOn).</summary>
        public static void NotifyOn<T>(this T source, string propertyName, Action<object, object> callback) where T : INotifyPropertyChanged
        {
            BindNotifier.NotifyOn(source, propertyName, callback);
        }

        /// <summary>string.IsNullOrWhiteSpace / IsNullOrEmpty called on the string.</summary>
        public static bool IsNullOrWhiteSpace(this string value)
        {
            return string.IsNullOrWhiteSpace(value);
        }

        public static bool IsNullOrEmpty(this string value)
        {
            return string.IsNullOrEmpty(value);
        }

        /// <summary>A percentage in tenths rounded to whole tens/fives (LabelUpdateBehavior.GetRounded, the utilization graph labels).</summary>
        public static int GetRounded(this int value)
        {
            return LabelUpdateBehavior.GetRounded(value, false);
        }
    }
}
