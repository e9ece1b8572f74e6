/*
 * Lets map items be dragged and dropped onto a RadMap to move them. OnAttached registers four
 * RadDragAndDropManager handlers on the map, and OnDetaching removes the same four. The drag query
 * makes the source's DataContext the payload and builds a cue from DraggableItemTemplate. The drop
 * handler converts the drop point to a location and asks the user to confirm. It then writes and
 * saves the item's new location, and moving a BTS that still sits at its base location also moves
 * the base location of every item on the map.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using Telerik.Windows.Controls;
using Telerik.Windows.Controls.DragDrop;
using Telerik.Windows.Controls.Map;
using PelveTro.MainScreen.ViewModels;
using System.Collections;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro
{
    public class MapDragAndDropBehavior : Behavior<RadMap>
    {
        #region Properties

        #region DraggableItemTemplate

        /// <summary>
        /// Template for the drag cue; it is applied to the dragged item's DataContext.
        /// </summary>
        public DataTemplate DraggableItemTemplate
        {
            get { return (DataTemplate)GetValue(DraggableItemTemplateProperty); }
            set { base.SetValue(DraggableItemTemplateProperty, value); }
        }

        public static readonly DependencyProperty DraggableItemTemplateProperty =
                             DependencyProperty.Register("DraggableItemTemplate", typeof(DataTemplate), typeof(MapDragAndDropBehavior), new UIPropertyMetadata(null));
        #endregion

        #endregion 

        #region Methods

        protected override void OnAttached()
        {
            base.OnAttached();

            RadDragAndDropManager.AddDragQueryHandler(AssociatedObject, OnDragQuery);
            RadDragAndDropManager.AddDragInfoHandler(AssociatedObject, OnDragInfo);
            RadDragAndDropManager.AddDropQueryHandler(AssociatedObject, OnDropQuery);
            RadDragAndDropManager.AddDropInfoHandler(AssociatedObject, OnDropInfo);
        }

        protected override void OnDetaching()
        {
            base.OnDetaching();

            RadDragAndDropManager.RemoveDragQueryHandler(this.AssociatedObject, OnDragQuery);
            RadDragAndDropManager.RemoveDragInfoHandler(this.AssociatedObject, OnDragInfo);
            RadDragAndDropManager.RemoveDropQueryHandler(this.AssociatedObject, OnDropQuery);
            RadDragAndDropManager.RemoveDropInfoHandler(this.AssociatedObject, OnDropInfo);
        }

        /// <summary>
        /// The DragQuery status decides whether a drag may start. The DropSourceQuery status
        /// decides whether the source accepts the drop target, and only a RadMap destination is
        /// accepted.
        /// </summary>
        void OnDragQuery(object sender, DragDropQueryEventArgs e)
        {
            if (e.Options.Status == DragStatus.DragQuery)
            {
                ContentControl source = e.Options.Source as ContentControl;

                // Verify whether the source in not correct - so no Drag should take a place
                if (source == null)
                {
                    // Marking the event handled without setting QueryResult stops the drag from
                    // starting.
                    e.Handled = true;
                    return;
                }

                // The payload is the view model itself; OnDropInfo later reads it back as
                // MapItemViewModelBase.
                e.Options.Payload = source.DataContext;
                ContentControl visual = new ContentControl
                {
                    Content = source.DataContext,
                    ContentTemplate = DraggableItemTemplate
                };

                // Set drag cue
                e.Options.DragCue = visual;
                e.QueryResult = true;
            }
            else if (e.Options.Status == DragStatus.DropSourceQuery)
            {
                if (e.Options.Destination is RadMap)
                {
                    e.QueryResult = true;
                }
            }
        }

        void OnDragInfo(object sender, DragDropEventArgs e)
        {
        }

        /// <summary>
        /// Any destination other than a RadMap leaves QueryResult unset, so drops elsewhere are
        /// refused.
        /// </summary>
        void OnDropQuery(object sender, DragDropQueryEventArgs e)
        {
            if (e.Options.Destination is RadMap)
            {
                e.QueryResult = true;
                e.Handled = true;
            }
        }

        void OnDropInfo(object sender, DragDropEventArgs e)
        {
            // Only the completed drop changes data; earlier drop statuses fall through untouched.
            if (e.Options.Status == DragStatus.DropComplete)
            {
                MapItemViewModelBase dragItem = e.Options.Payload as MapItemViewModelBase;
                RadMap map = e.Options.Destination as RadMap;
                if (dragItem == null || map == null)
                {
                    e.Handled = true;
                    return;
                }
                MapItemChild dragItemData = dragItem.CorrespondChild.MapData as MapItemChild;

                if (dragItemData == null)
                {
                    e.Handled = true;
                    return;
                }

                // RelativeDragPoint is converted to map coordinates before the dialog opens, so
                // the location reflects where the item was released.
                Location newLocation = Location.GetCoordinates(map, e.Options.RelativeDragPoint);
                // Only Cancel aborts the move; every other result lets it go ahead.
                if (MessageBoxViewModel.Show(String.Format(GlobalResource.DeviceLocationChangeMessage, dragItem.CorrespondChild.Model.Name), IoC.Get<IRuntimeSettings>().ManagerName, MessageBoxButton.OKCancel, MessageBoxImage.Question) == MessageBoxResult.Cancel)
                {
                    return;
                }

                // This comparison must run before ItemLocation is overwritten below. Otherwise
                // ItemLocation would already equal newLocation and the BTS case would never match.
                if (dragItemData.ItemLocation.Equals(dragItemData.BaseLocation) && dragItem.CorrespondChild.Model is IBts)
                {
                    var items = ((IEnumerable)map.FindChildByType<DynamicLayer>().Items);
                    // Each item in the DynamicLayer is cast to MapItemViewModelBase and then to
                    // MapItemChild, so every layer item must be of those types.
                    foreach (MapItemViewModelBase item in items)
                    {
                        ((MapItemChild)item.CorrespondChild.MapData).BaseLocation = newLocation;
                    }
                }

                dragItemData.ItemLocation = newLocation;
                // The location is saved right after it is assigned, and UpdateLayout then redraws
                // the map with the moved item.
                dragItemData.SaveItemLocation();
                map.UpdateLayout();
            }
        }

        #endregion
    }
}
