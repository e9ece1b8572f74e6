/*
 * Provides a numeric spinner built on RangeBase, with a templated text box as its input surface.
 * Up/Down keys, the Increase/Decrease commands and the mouse wheel all step through
 * IncreaseInternal or DecreaseInternal. Those methods move a private working copy, _internalValue,
 * and then assign Value. Value coercion clamps to Minimum and Maximum and can round to
 * DecimalPlaces, and the change callback copies the result back into _internalValue and requeries
 * command state. Typed text is filtered per keystroke, tidied on each change and pushed through
 * the text box's Text MultiBinding. NumericUpDownValueConverter formats a number with a given
 * count of decimals and parses text back.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using BraveRo.Extentions;

namespace BraveRo.Controls
{
    /// <summary>
    /// The NumericUpDown control is a variation of the common up/down control which allows the value to be incremented or decremented.
    /// </summary>
    [TemplatePart(Name = "PART_TextBox", Type = typeof(TextBox))]
    public class NumericUpDown : RangeBase
    {
        #region Private fields
        /// <summary>
        /// Declared before the command and property fields because static field initialisers run in
        /// textual order, and those fields read it.
        /// </summary>
        private static Type s_thisType = typeof(NumericUpDown);
        /// <summary>
        /// Working copy of Value that stepping and the CanExecute checks read. It is kept in step
        /// by the Value change callback, clamping in coercion, text edits and every step.
        /// </summary>
        private double _internalValue;
        /// <summary>
        /// False until the first step, which then seeds _internalValue from Value.
        /// </summary>
        private bool _initialized;
        private TextBox _textBox;
        /// <summary>
        /// Kept in a field so IsEditableProperty_Changed can detach the same delegate instance it
        /// attached.
        /// </summary>
        private MouseWheelEventHandler _mouseWheelEventHandler;
        #endregion

        #region Commands
        /// <summary>
        /// Routed commands bound to Up/Down in the constructor and on the text box; their
        /// CanExecute handlers turn them off at the range limits.
        /// </summary>
        public static RoutedUICommand Increase = new RoutedUICommand("Increase", "Increase", s_thisType);
        public static RoutedUICommand Decrease = new RoutedUICommand("Decrease", "Decrease", s_thisType);
        #endregion

        #region Dependency properties
        /// <summary>
        /// Decimal places property
        /// </summary>
        public static readonly DependencyProperty DecimalPlacesProperty = DependencyProperty.Register(
                                                                                                 "DecimalPlaces",
                                                                                                 typeof(
                                                                                                     int),
                                                                                                 s_thisType,
                                                                                                 new FrameworkPropertyMetadata
                                                                                                     (
                                                                                                     0,
                                                                                                     FrameworkPropertyMetadataOptions.
                                                                                                         BindsTwoWayByDefault,
                                                                                                     DecimalPlacesProperty_Changed,
                                                                                                     DecimalPlacesProperty_Coerce));

        /// <summary>
        /// Increment property
        /// </summary>
        public static readonly DependencyProperty IncrementProperty = DependencyProperty.Register(
                                                                                             "Increment",
                                                                                             typeof(double),
                                                                                             s_thisType,
                                                                                             new UIPropertyMetadata(1.0));

        /// <summary>
        /// Is editable
        /// </summary>
        public static readonly DependencyProperty IsEditableProperty = ComboBox.IsEditableProperty.AddOwner(s_thisType,
                                                                                  new FrameworkPropertyMetadata(true,
                                                                                                                FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                                                                IsEditableProperty_Changed));

        /// <summary>
        /// Optional list of permitted values. When set, a step that lands off the list jumps to the
        /// neighbouring list entry instead.
        /// </summary>
        public static readonly DependencyProperty AllowedValuesProperty = DependencyProperty.Register("AllowedValues",
                                                                                                  typeof(
                                                                                                      ObservableCollection
                                                                                                      <double>),
                                                                                                  s_thisType,
                                                                                                  new FrameworkPropertyMetadata
                                                                                                      (
                                                                                                      null,
                                                                                                      AllowedValuesProperty_Changed,
                                                                                                      AllowedValuesProperty_Coerce));
        #endregion

        #region Constructors
        /// <summary>
        /// Replaces the RangeBase defaults: Maximum becomes 10 and Value becomes 0. Value also
        /// gains this class's change and coercion callbacks, so every assignment to Value is
        /// clamped by ValueProperty_Coerce.
        /// </summary>
        static NumericUpDown()
        {
            DefaultStyleKeyProperty.OverrideMetadata(s_thisType, new FrameworkPropertyMetadata(s_thisType));
            MaximumProperty.OverrideMetadata(s_thisType,
                                             new FrameworkPropertyMetadata(10.0,
                                                                           FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                           MaximumProperty_Changed));
            ValueProperty.OverrideMetadata(s_thisType,
                                           new FrameworkPropertyMetadata(0.0,
                                                                         FrameworkPropertyMetadataOptions.AffectsMeasure |
                                                                         FrameworkPropertyMetadataOptions.AffectsArrange |
                                                                         FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                         ValueProperty_Changed,
                                                                         ValueProperty_Coerce));
        }

        /// <summary>
        /// The arrow keys are bound on the control as well as on the text box in OnApplyTemplate,
        /// so they also step when the control itself has focus.
        /// </summary>
        public NumericUpDown()
        {
            _mouseWheelEventHandler = _textBox_MouseWheel;
            InputBindings.Add(new KeyBinding(Increase, new KeyGesture(Key.Up)));
            InputBindings.Add(new KeyBinding(Decrease, new KeyGesture(Key.Down)));
            CommandBindings.Add(new CommandBinding(Increase, IncreaseExecute, CanIncreaseExecute));
            CommandBindings.Add(new CommandBinding(Decrease, DecreaseExecute, CanDecreaseExecute));
        }
        #endregion

        #region Properties
        public int DecimalPlaces
        {
            get { return (int)GetValue(DecimalPlacesProperty); }
            set { SetValue(DecimalPlacesProperty, value); }
        }

        public double Increment
        {
            get { return (double)GetValue(IncrementProperty); }
            set { SetValue(IncrementProperty, value); }
        }

        public bool IsEditable
        {
            get { return (bool)GetValue(IsEditableProperty); }
            set { SetValue(IsEditableProperty, value); }
        }

        /// <summary>
        /// Null, the default, means any value reached by Increment is accepted.
        /// </summary>
        public ObservableCollection<double> AllowedValues
        {
            get
            {
                object value = GetValue(AllowedValuesProperty);
                if (value != null)
                {
                    return (ObservableCollection<double>)value;
                }
                return null;
            }
            set { SetValue(AllowedValuesProperty, value); }
        }
        #endregion

        #region Public methods
        /// <summary>
        /// Populates the control template
        /// </summary>
        public override void OnApplyTemplate()
        {
            // The template must supply a TextBox named PART_TextBox, because the result is used at
            // once without a null check.
            _textBox = GetChildControl<TextBox>("PART_TextBox");
            _textBox.PreviewTextInput += _textBox_PreviewTextInput;
            
            _textBox.TextChanged += _textBox_TextChanged;

            _textBox.MouseWheel += _textBox_MouseWheel;
            _textBox.LostFocus += _textBox_LostFocus;
            _textBox.InputBindings.Add(new KeyBinding(Increase, new KeyGesture(Key.Up)));
            _textBox.InputBindings.Add(new KeyBinding(Decrease, new KeyGesture(Key.Down)));
        }
        #endregion

        #region Private methods

        /// <summary>
        /// Returns null when the part is absent or is not a T.
        /// </summary>
        protected  T GetChildControl<T>(string ctrlName) where T :DependencyObject
        {
            return GetTemplateChild(ctrlName) as T;
        }

        /// <summary>
        /// Setting Handled to true rejects the keystroke, so a non-editable control refuses all
        /// typed input here.
        /// </summary>
        private void _textBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            e.Handled = !IsEditable;
            if (!IsEditable)
            {
                return;
            }
            TextBox textBox = (TextBox) sender;
            double result = 0;

            // A keystroke is rejected only if it does not parse as a number, is not an allowed
            // decimal point and is not an allowed minus. A '.' is allowed when DecimalPlaces > 0
            // and the text has no '.' yet, and a '-' only with the caret at index 0. Example: with
            // DecimalPlaces 0, '.' is rejected, while '5' parses and is accepted.
            e.Handled = !double.TryParse(e.Text, out result) && !(e.Text == "." && DecimalPlaces > 0 &&
                                                                  !_textBox.Text.Contains("."))
                        && (e.Text != "-" || _textBox.CaretIndex != 0);
        }

        /// <summary>
        /// Assigning Text inside this handler raises TextChanged again, so each cleanup step
        /// re-enters the handler with the edited text before the later steps run.
        /// </summary>
        private void _textBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (_textBox == null || _textBox.Text == null)
            {
                return;
            }
            // A leading '.' is dropped, so '.5' becomes '5'.
            if (!string.IsNullOrEmpty(_textBox.Text) && _textBox.Text.StartsWith("."))
            {
                _textBox.Text = _textBox.Text.Remove(0, 1);
            }
            if (_textBox.Text.Contains(" "))
            {
                _textBox.Text = _textBox.Text.Replace(" ", "");
            }

            if (DecimalPlaces > 0 && !string.IsNullOrEmpty(_textBox.Text))
            {
                // With decimals enabled, short text stays in the box and is not pushed to the
                // source. Example: Maximum 10 and DecimalPlaces 2 give a threshold of 2 + 2 = 4
                // characters, so '1.5' waits and '1.50' is pushed.
                if (_textBox.Text.Count() < Maximum.ToString().Count() + DecimalPlaces)
                {
                     return;
                }
            }

            int minusIndex = _textBox.Text.IndexOf("-");
            // A minus after the first character discards everything before it: '12-3' becomes
            // '-3'.
            if (minusIndex > 0)
            {
                _textBox.Text = _textBox.Text.Remove(0, minusIndex);
            }
            // Writes the text back through the MultiBinding. That source update can change Value,
            // and _internalValue then follows the result.
            var expression = BindingOperations.GetMultiBindingExpression(_textBox, TextBox.TextProperty);
            if (expression != null)
            {
                expression.UpdateSource();
            }

            _internalValue = Value;
        }

        /// <summary>
        /// Intercepts the user using the mouse wheel and updates the value
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void _textBox_MouseWheel(object sender, MouseWheelEventArgs e)
        {
            // A positive delta steps up, and anything else, zero included, steps down. Marking the
            // event handled stops the wheel from also scrolling a parent.
            if (e.Delta>0)
            {
                IncreaseInternal();
            }
            else
            {
                DecreaseInternal();
            }
            e.Handled = true;
        }

        /// <summary>
        /// Occurs when the user changes updates the underlying source manually
        /// </summary>
        private static void ValueProperty_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Runs after coercion, so _internalValue receives the clamped, rounded value. The
            // requery lets Increase and Decrease re-check their limits.
            NumericUpDown control = (NumericUpDown)sender;
            control._internalValue = control.Value;
            CommandManager.InvalidateRequerySuggested();
        }

        /// <summary>
        /// Example with Minimum 0 and Maximum 10: 12 returns 10 and -1 returns 0, and both cases
        /// also set _internalValue. Values already in range are changed only by the rounding step
        /// below.
        /// </summary>
        private static object ValueProperty_Coerce(DependencyObject sender, object value)
        {
            NumericUpDown control = (NumericUpDown)sender;

            double currentNumericUpDownValue = control.Value;
            if ((double)value < control.Minimum)
            {
                control._internalValue = control.Minimum;
                return control.Minimum;
            }

            if ((double)value > control.Maximum)
            {
                control._internalValue = control.Maximum;
                return control.Maximum;
            }

            if (control.Increment.GetDecimalPlaces() > control.DecimalPlaces)
            {
                // This rounds the incoming value. Math.Round rounds midpoints
                // to even: 2.25 at one place gives 2.2.
                return System.Math.Round((double)value, control.DecimalPlaces);
            }

            return value;
        }

        private static void MaximumProperty_Changed(DependencyObject sender,
                                                    DependencyPropertyChangedEventArgs e)
        {
            
        }


        private static void DecimalPlacesProperty_Changed(DependencyObject sender,
                                                          DependencyPropertyChangedEventArgs e)
        {

        }

        private static void AllowedValuesProperty_Changed(DependencyObject sender,
                                                          DependencyPropertyChangedEventArgs e)
        {
        }

        private static object AllowedValuesProperty_Coerce(DependencyObject sender, object value)
        {
            return value;

        }

        /// <summary>
        /// Clamps to 0..99, so -3 becomes 0 and 150 becomes 99.
        /// </summary>
        private static object DecimalPlacesProperty_Coerce(DependencyObject sender, object value)
        {
            int val = (int)value;
            if (val < 0) return 0;
            if (val > 99) return 99;
            return value;
        }

        /// <summary>
        /// When IsEditable turns false, the wheel handler is attached to the control itself, and
        /// turning it true detaches it. The text box keeps its own wheel handler from
        /// OnApplyTemplate in both cases.
        /// </summary>
        private static void IsEditableProperty_Changed(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {

            NumericUpDown nud = (NumericUpDown)sender;

            if ((bool)e.NewValue)
            {
                nud.MouseWheel -= nud._mouseWheelEventHandler;
            }
            else
            {
                nud.MouseWheel += nud._mouseWheelEventHandler;
            }
        }

        private void IncreaseExecute(object sender, ExecutedRoutedEventArgs e)
        {

            IncreaseInternal();
        }

        /// <summary>
        /// If the next step is not in AllowedValues, the entry after the current value is taken, or
        /// the current value stays when there is none. Example: list {1, 2, 5}, current 2,
        /// Increment 1: 3 is absent and IndexOf(2)+1 = 2, so the result is 5. From 5 the index is
        /// 3, past the end, so it stays 5. A current value missing from the list gives IndexOf -1,
        /// so index 0 picks the first entry.
        /// </summary>
        private void IncreaseInternal()
        {
            if (!_initialized)
            {
                _initialized = true;
                _internalValue = Value;
            }

            double newVal = _internalValue + Increment;

            if (AllowedValues != null)
            {
                if (!AllowedValues.Contains(newVal))
                {
                    int index = AllowedValues.IndexOf(_internalValue) + 1;
                    if (index < AllowedValues.Count)
                    {
                        newVal = AllowedValues[index];
                    }
                    else
                    {
                        newVal = _internalValue;
                    }
                }
            }
            _internalValue = newVal;
            // The assignment goes through ValueProperty_Coerce, which may clamp both Value and
            // _internalValue.
            Value = _internalValue;
        }

        private void CanIncreaseExecute(object sender, CanExecuteRoutedEventArgs e)
        {
            // Disabled at Maximum and whenever a full Increment would overshoot it. Example:
            // Maximum 10, Increment 1 and current 9.5 give 10.5 > 10, so Increase is off although
            // 9.5 is below the limit.
            e.CanExecute = _internalValue != Maximum && _internalValue + Increment <= Maximum;
        }

        private void DecreaseExecute(object sender, ExecutedRoutedEventArgs e)
        {
            DecreaseInternal();
        }

        /// <summary>
        /// Mirrors IncreaseInternal: an off-list result takes the entry before the current one.
        /// Example: list {1, 2, 5}, current 5, Increment 1: 4 is absent and IndexOf(5)-1 = 1, so
        /// the result is 2. From 1, or from a value not in the list, the index is negative and the
        /// value stays.
        /// </summary>
        private void DecreaseInternal()
        {
            if (!_initialized)
            {
                _initialized = true;
                _internalValue = Value;
            }

            double newVal = _internalValue - Increment;

            if (AllowedValues != null)
            {
                if (!AllowedValues.Contains(newVal))
                {
                    int index = AllowedValues.IndexOf(_internalValue) - 1;
                    newVal = index>=0 ? AllowedValues[index] : _internalValue;
                }
            }
            _internalValue = newVal;
            Value = _internalValue;
        }

        private void CanDecreaseExecute(object sender, CanExecuteRoutedEventArgs e)
        {
            // Same rule as CanIncreaseExecute, applied against Minimum.
            e.CanExecute = _internalValue != Minimum && _internalValue - Increment >= Minimum;
        }

        public void _textBox_LostFocus(object sender, RoutedEventArgs e)
        {
            // Empty text on leaving is replaced with Minimum and pushed to the source. The
            // MultiBinding must exist here, as expression is used without a null check.
            // Other text is pushed to the source as typed.
            if (string.IsNullOrEmpty(_textBox.Text))
            {
                _textBox.Text = Minimum.ToString();
                var expression = BindingOperations.GetMultiBindingExpression(_textBox, TextBox.TextProperty);
                expression.UpdateSource();
            }
            else
            {
                var expression = BindingOperations.GetMultiBindingExpression(_textBox, TextBox.TextProperty);
                if (expression != null)
                {
                    expression.UpdateSource();
                }
            }
        }
        #endregion
    }


    /// <summary>
    /// this class is to converter the multibinding to data represente
    /// </summary>
    public class NumericUpDownValueConverter : IMultiValueConverter
    {
        /// <summary>
        /// Expects exactly two values, the number and the count of decimals, and builds a composite
        /// format such as '{0:F2}'. Example: 3.14159 with 2 gives '3.14', formatted in the current
        /// culture. Any other array length returns the array itself.
        /// </summary>
        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (values != null && values.Length == 2)
            {
                double value = System.Convert.ToDouble(values[0]);
                System.Text.StringBuilder formatter = new System.Text.StringBuilder("{0:F");
                formatter.Append(values[1]);
                formatter.Append("}");
                return string.Format(formatter.ToString(), value);
            }
            return values;
        }

        /// <summary>
        /// Each '.' is swapped for the current culture's decimal separator before parsing, so '1.5'
        /// parses as 1.5 under a comma culture. Empty text or a parse failure yields a boxed int 0
        /// rather than a double, and the result always has exactly one element.
        /// </summary>
        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            if (string.IsNullOrEmpty(value.ToString()))
            {
                return new object[] { 0 };

            }
            double backValue = 0;
            try
            {
                backValue = double.Parse(value.ToString().Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator));
            }
            catch (Exception)
            {
                return new object[] { 0 };
            }

            return new object[] { System.Convert.ToDouble(backValue) };
        }
    }
}
