/*
 * Keeps several Visifire charts zoomed and scrolled together through the chart service. A user
 * action on a chart's first X axis goes to the service, and the service raises an event that every
 * attached behavior applies to its own chart's first X axis. Each push to the service is skipped
 * when the new value equals the one the service already holds, so a synchronised chart does not
 * echo the same change back. OnDetaching must undo every subscription made in OnAttached.
 */
using System.Windows;
using System.Windows.Interactivity;
using Caliburn.Micro;
using Visifire.Charts;
using WmuxDALIntefaces;

namespace WmuxSpectrum
{
    public class ChartZoomBehavior : Behavior<Chart>
    {
        /// <summary>
        /// Resolved through the IoC locator in OnAttached; every handler below depends on it being
        /// set.
        /// </summary>
        private IChartService _chartService;

        protected override void OnAttached()
        {
            base.OnAttached();

            _chartService = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IChartService>();
            _chartService.ZoomChanged += _chartService_ZoomChanged;
            _chartService.ScrollOccured += _chartService_ScrollOccured;

            // Charts without an X axis still receive service events; the handlers below ignore
            // them for such charts.
            if (AssociatedObject.AxesX.Count > 0)
            {
                AssociatedObject.AxesX[0].OnZoom += ChartZoomBehavior_OnZoom;
                AssociatedObject.AxesX[0].Scroll += ChartZoomBehavior_Scroll;
            }
        }

        protected override void OnDetaching()
        {
            base.OnDetaching();

            _chartService.ZoomChanged -= _chartService_ZoomChanged;
            _chartService.ScrollOccured -= _chartService_ScrollOccured;

            if (AssociatedObject.AxesX.Count > 0)
            {
                AssociatedObject.AxesX[0].OnZoom -= ChartZoomBehavior_OnZoom;
                AssociatedObject.AxesX[0].Scroll -= ChartZoomBehavior_Scroll;
            }
        }

        private void ChartZoomBehavior_OnZoom(object sender, AxisZoomEventArgs e)
        {
            // Compares with the last range stored in the service. If applying the zoom raises
            // OnZoom on another chart, equal values stop it being sent again.
            if (_chartService.MinRange != (double)e.MinValue || _chartService.MaxRange != (double)e.MaxValue)
                _chartService.Zoom(sender, (double)e.MinValue, (double)e.MaxValue);
        }

        private void _chartService_ZoomChanged(object sender, double min, double max)
        {
            // Sender is the axis that raised the original zoom, passed on by ChartService.Zoom.
            Axis chartAx = sender as Axis;

            if (AssociatedObject.AxesX.Count == 0)
                return;

            AssociatedObject.AxesX[0].Zoom(min, max);
            // Copies the source axis offset so the zoomed window lines up on both charts.
            AssociatedObject.AxesX[0].ScrollBarOffset = chartAx.ScrollBarOffset;
        }

        private void ChartZoomBehavior_Scroll(object sender, AxisScrollEventArgs e)
        {
            // Compares against the last broadcast scroll value to avoid re-sending an unchanged
            // position.
            if (_chartService.LastScrollValue != e.ScrollEventArgs.NewValue)
                _chartService.Scroll(sender, e.ScrollEventArgs.NewValue);
        }

        private void _chartService_ScrollOccured(object sender)
        {
            Axis chartAx = sender as Axis;

            if (AssociatedObject.AxesX.Count == 0)
                return;

            // Only the offset is copied; the scroll value kept in the service is used just for the
            // duplicate check.
            AssociatedObject.AxesX[0].ScrollBarOffset = chartAx.ScrollBarOffset;
        }
    }
}
