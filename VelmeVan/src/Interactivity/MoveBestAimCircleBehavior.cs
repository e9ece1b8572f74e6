/*
 * Places the aim view horizontally from the OwnAngle of its view model each time its data context
 * changes. It resets and collapses the view when the new context is not an AlignmentAimViewModel.
 */
using System.Windows;
using System.Windows.Interactivity;
using VelmeVan.AntAlignment.Views;
using VelmeVan.AntAlignment.ViewModels;

namespace VelmeVan.Interactivity
{
    public class MoveBestAimCircleBehavior : Behavior<AlignmentAimView>
    {

        protected override void OnAttached()
        {
            AssociatedObject.DataContextChanged +=AssociatedObjectDataContextChanged;
        }

        private void AssociatedObjectDataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            var ownerViewModel = e.NewValue as AlignmentAimViewModel;
            if (ownerViewModel == null)
            {
                AssociatedObject.Margin = new Thickness(0, 0, 0, 0);
                
                AssociatedObject.Visibility = Visibility.Collapsed;
                return;
            }
            // The division is done on integers, so mv is 18, not 18.2. An OwnAngle of 10 therefore
            // moves the view 180 units to the right.
            var mv = (1092/60);
            var margin = ownerViewModel.Model.OwnAngle * mv;
            AssociatedObject.Visibility = Visibility.Visible;
            AssociatedObject.Margin = new Thickness(margin, 0, 0, 0);
        }
    }
}
