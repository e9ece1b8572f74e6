using System;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Service that provides us the functionality for a syncronization between levels graphs and ssi graph.
    /// </summary>
    public interface IChartService : ISingletoneService, IDisposable
    {
        /// <summary>
        /// Returns the minimal value for the zooming.
        /// </summary>
        double MinRange { get;}

        /// <summary>
        /// Returns the maximal value for the zooming.
        /// </summary>
        double MaxRange { get;}

        /// <summary>
        /// Returns the last value of the scrolling.
        /// </summary>
        double LastScrollValue { get;}

        /// <summary>
        /// Event that rises when zooming occure.
        /// </summary>
        event Action<object, double, double> ZoomChanged;

        /// <summary>
        /// Event that rises when scrolling occure.
        /// </summary>
        event Action<object> ScrollOccured;

        /// <summary>
        /// A method with deals with the zooming between the charts.
        /// </summary>
        /// <param name="sender">The object which calls this command.</param>
        /// <param name="min">The minimal value.</param>
        /// <param name="max">The maximal value.</param>
        void Zoom(object sender, double min, double max);

        /// <summary>
        /// A method with deals with the scrolling between the charts.
        /// </summary>
        /// <param name="sender">The object which calls this command.</param>
        /// <param name="scrollValue">THe value by which scrolling is done.</param>
        void Scroll(object sender, double scrollValue);
    }
}
