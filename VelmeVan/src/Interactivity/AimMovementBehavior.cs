/*
 * Moves the attached element sideways to follow the antenna alignment angle. The constructor gets
 * the alignment element from the IoC container, OnAttached subscribes to its angle-change event
 * and sets the scale, and OnDetaching unsubscribes. Each accepted angle is turned into a left
 * margin.
 */
using System.Windows;
using System.Windows.Interactivity;
using Caliburn.Micro;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxDALIntefaces.Fta;

namespace VelmeVan.Interactivity
{
    public class AimMovementBehavior : Behavior<FrameworkElement>
    {
        private readonly IAntennaAlignmentElement _alignmentElement;
        private double _increment;
        private double _size;
        private int _oldAngle;

        public AimMovementBehavior()
        {
            _alignmentElement = IoC.Get<WmuxDALIntefaces.IDataAccess>().DataLayer.AntAlignmnetElement;
        }

        protected override void OnAttached()
        {
            base.OnAttached();
            _alignmentElement.CurrentAngleChanged += DataProviderOnCurrentAngleChanged;
            _size = 1092;
            // A 1092-unit span over 60 degrees gives 18.2 units per degree of angle.
            _increment = _size / 60;
        }

        private void DataProviderOnCurrentAngleChanged(int angle)
        {
            // _oldAngle starts at 0, so a first reported angle of 0 is skipped.
            if (_oldAngle == angle)
            {
                return;
            }
            if (angle > 75 || angle < -75)
            {
                return;
            }
            // For example, 30 degrees gives a margin of 30 * 18.2 = 546, and -10 degrees gives
            // -182, which shifts the element left.
            var newMargin = angle * _increment;
            AssociatedObject.Margin = new Thickness(newMargin, 0, 0, 0);
            // The angle is stored only after it has been applied, so an angle rejected by the
            // range check does not block a later valid one.
            _oldAngle = angle;
        }

        protected override void OnDetaching()
        {
            base.OnDetaching();
            _alignmentElement.CurrentAngleChanged -= DataProviderOnCurrentAngleChanged;
        }
    }
}
