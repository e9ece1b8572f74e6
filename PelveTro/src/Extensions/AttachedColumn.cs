/*
 * Four per-column values are kept on a DataGridColumn as attached dependency properties, each read
 * and written through a typed static Get/Set pair. Only the name getter computes anything. The
 * three flags simply return what is stored, or their registered default.
 */
using System.Windows;
using System.Windows.Controls;

namespace PelveTro.Extensions
{
    /// <summary>
    /// Attached settings of a grid column that GridColumnsVisibilityBehavior reads and writes:
    /// its name in the saved settings (default: the header text), whether the unit supports it,
    /// whether the user selected it and whether the user may change that.
    /// </summary>
    public static class AttachedColumn
    {
        public static readonly DependencyProperty ColumnNameProperty =
            DependencyProperty.RegisterAttached("ColumnName", typeof(string), typeof(AttachedColumn), new PropertyMetadata(null));
        /// <summary>
        /// The three flag properties default to true, so a column with nothing set counts as
        /// supported, selected and enabled.
        /// </summary>
        public static readonly DependencyProperty SupportedProperty =
            DependencyProperty.RegisterAttached("Supported", typeof(bool), typeof(AttachedColumn), new PropertyMetadata(true));
        public static readonly DependencyProperty SelectedProperty =
            DependencyProperty.RegisterAttached("Selected", typeof(bool), typeof(AttachedColumn), new PropertyMetadata(true));
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled", typeof(bool), typeof(AttachedColumn), new PropertyMetadata(true));

        public static string GetColumnName(DataGridColumn column)
        {
            // An unset ColumnName is null, so the header's ToString text is used instead, and a
            // null header gives an empty string. Setting ColumnName back to null restores this
            // header fallback.
            return (string)column.GetValue(ColumnNameProperty) ?? (column.Header == null ? string.Empty : column.Header.ToString());
        }
        public static void SetColumnName(DataGridColumn column, string value) { column.SetValue(ColumnNameProperty, value); }
        /// <summary>
        /// The unboxing cast cannot meet null here because the property is registered as bool with
        /// a bool default.
        /// </summary>
        public static bool GetSupported(DataGridColumn column) { return (bool)column.GetValue(SupportedProperty); }
        public static void SetSupported(DataGridColumn column, bool value) { column.SetValue(SupportedProperty, value); }
        public static bool GetSelected(DataGridColumn column) { return (bool)column.GetValue(SelectedProperty); }
        public static void SetSelected(DataGridColumn column, bool value) { column.SetValue(SelectedProperty, value); }
        public static bool GetEnabled(DataGridColumn column) { return (bool)column.GetValue(EnabledProperty); }
        public static void SetEnabled(DataGridColumn column, bool value) { column.SetValue(EnabledProperty, value); }
    }
}
