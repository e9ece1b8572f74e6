/*
 * Keeps a DataGrid's column visibility, selection and order in step with the GridColumns
 * dictionary in the runtime settings, keyed by each column's AttachedColumn name. On load it first
 * adds any grid column that has no stored entry, then applies the stored visibility, display index
 * and selection to the grid. When the user drags a column, the stored indices shift to follow the
 * move. A column-selection screen, reached through the grid column visibility service, gets the
 * current columns when it opens and writes the chosen selection back when it closes, but only when
 * it was opened from a grid. All handlers are removed on detach, which a detected disconnection
 * also triggers.
 */
using System.Collections;
using System;
using System.Linq;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using Caliburn.Micro;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Services;
using BraveRo.Controls;

namespace PelveTro.Extensions
{
    public class GridColumnsVisibilityBehavior : Behavior<DataGrid>
    {
        /// <summary>
        /// Resolved once in OnAttached; its GridColumns dictionary holds the column state that
        /// load, reorder and selection all read and write.
        /// </summary>
        private IRuntimeSettings _settings;
        protected override void OnAttached()
        {
            _settings = IoC.Get<IRuntimeSettings>();
            // The service is resolved again on detach, so the -= there removes this handler only
            // if the factory returns the same service instance.
            IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IGridColumnsVisibilityService>().OnColumnsSelectionScreenOpened += OnOnColumnsSelectionScreenOpened;
            IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IGridColumnsVisibilityService>().OnColumnsSelectionScreenClosed += OnOnColumnsSelectionScreenClosed;
            IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>().OnDisconnectionDetected+=OnOnDisconnectionDetected;
            AssociatedObject.Loaded += DataGridOnLoaded;
            AssociatedObject.ColumnReordered += DataGridOnColumnReordered;
            base.OnAttached();
        }

        private void OnOnDisconnectionDetected()
        {
            // Detach runs OnDetaching, which drops every subscription made in OnAttached.
            Detach();
        }

        protected override void OnDetaching()
        {
            IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IGridColumnsVisibilityService>().OnColumnsSelectionScreenOpened -= OnOnColumnsSelectionScreenOpened;
            IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IGridColumnsVisibilityService>().OnColumnsSelectionScreenClosed -= OnOnColumnsSelectionScreenClosed;
            IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>().OnDisconnectionDetected -= OnOnDisconnectionDetected;
            AssociatedObject.Loaded -= DataGridOnLoaded;
            AssociatedObject.ColumnReordered -= DataGridOnColumnReordered;
            base.OnDetaching();
        }

        private void DataGridOnLoaded(object sender, RoutedEventArgs routedEventArgs)
        {
            // Runs first so every grid column has a stored entry before the stored state is
            // applied.
            RebuildStorage();
            _settings.GridColumns.ForEach(column =>
            {
                // Each stored name is expected to match a column in this grid, otherwise First
                // throws InvalidOperationException.
                var col = AssociatedObject.Columns.First(a => AttachedColumn.GetColumnName(a).Equals(column.Value.ColumnName));
                // A column that is selected but not supported stays collapsed.
                col.Visibility = column.Value.IsSelected && AttachedColumn.GetSupported(col) ? Visibility.Visible : Visibility.Collapsed;
                col.DisplayIndex = column.Value.DisplayIndex;
                AttachedColumn.SetSelected(col, column.Value.IsSelected);
            });
        }

        private void DataGridOnColumnReordered(object sender, System.Windows.Controls.DataGridColumnEventArgs eventArgs)
        {
                     
            // Columns with no stored entry are ignored, so their moves are not tracked.
            if (_settings.GridColumns.Any(column => column.Key.Equals(AttachedColumn.GetColumnName(eventArgs.Column))))
            {
                int formerIndex = _settings.GridColumns.First(column => column.Key.Equals(AttachedColumn.GetColumnName(eventArgs.Column))).Value.DisplayIndex;
                int newIndex = eventArgs.Column.DisplayIndex;
                // Shifts the columns between the two positions to close the gap. Moving from 4 to
                // 1 turns stored indices 1..3 into 2..4, and moving from 1 to 4 turns 2..4 into
                // 1..3. The moved column sits at formerIndex, which both ranges exclude.
                if (newIndex < formerIndex) _settings.GridColumns.ForEach(column =>
                {
                    if (column.Value.DisplayIndex >= newIndex
                       && column.Value.DisplayIndex < formerIndex) column.Value.DisplayIndex += 1;
                });

                else if (newIndex > formerIndex) _settings.GridColumns.ForEach(column =>
                {
                    if (column.Value.DisplayIndex <= newIndex
                       && column.Value.DisplayIndex > formerIndex) column.Value.DisplayIndex -= 1;
                });

                // Set only after the shift so the moved column is not shifted along with the
                // others.
                _settings.GridColumns.First(column => column.Key.Equals(AttachedColumn.GetColumnName(eventArgs.Column))).Value.DisplayIndex = newIndex;
            }
        }

        private void OnOnColumnsSelectionScreenClosed(List<IGridColumn> gridColumns, bool fromGrid)
        {
            // Ignores selection screens that were not opened from a grid.
            if (!fromGrid) return;
            SetSelectedColumns(gridColumns);
        }

        private void OnOnColumnsSelectionScreenOpened(Action<List<IGridColumn>> action, bool fromGrid)
        {
            if (!fromGrid) return;
            // Hands the current column list back to the screen through its callback.
            action(GetCurrentColumns());
        }

        /// <summary>
        /// For each grid column without a stored entry, frees its display index if it is taken,
        /// then stores the column with its current index and selected flag. For example, with
        /// stored indices 0, 1 and 2 and a new column at 1, the stored ones become 0, 2 and 3 and
        /// the new one is added at 1.
        /// </summary>
        private void RebuildStorage()
        {
            AssociatedObject.Columns.ForEach(column =>
                                {
                                    if (!_settings.GridColumns.ContainsKey(AttachedColumn.GetColumnName(column)))
                                    {
                                        if (_settings.GridColumns.Any(a => a.Value.DisplayIndex == column.DisplayIndex))              
                                        _settings.GridColumns.ForEach(a => { if (a.Value.DisplayIndex >= column.DisplayIndex) a.Value.DisplayIndex += 1; }); 
                                        
                                        
                                        _settings.GridColumns.Add(AttachedColumn.GetColumnName(column), new GridColumn(AttachedColumn.GetColumnName(column))
                                        {
                                            DisplayIndex = column.DisplayIndex,
                                            IsSelected = AttachedColumn.GetSelected(column)
                                            
                                        });
                                    }
                                });
        }

        /// <summary>
        /// Lists only supported columns, named by header text rather than the AttachedColumn name,
        /// with DisplayIndex left at 0.
        /// </summary>
        private List<IGridColumn> GetCurrentColumns()
        {
            var currentColumns = new List<IGridColumn>();
            AssociatedObject.Columns.ForEach(column =>
            {
                if (AttachedColumn.GetSupported(column))
                {
                    currentColumns.Add(new GridColumn(column.Header.ToString())
                        {
                            IsSelected = AttachedColumn.GetSelected(column),
                            IsEnabled = AttachedColumn.GetEnabled(column)
                        });
                }
                });
            return currentColumns;
        }

        /// <summary>
        /// Matches each supported column to the returned list by header text, and First throws if
        /// none matches. It then writes the flag to the column, to its stored entry (looked up by
        /// AttachedColumn name) and to its visibility.
        /// </summary>
        private void SetSelectedColumns(IEnumerable<IGridColumn> selectedColumns)
        {
            AssociatedObject.Columns.ForEach(column =>
                                                 {
                                                     if (AttachedColumn.GetSupported(column))
                                                     {
                                                         AttachedColumn.SetSelected(column, selectedColumns.First( a => a.ColumnName.Equals(column.Header.ToString())).IsSelected);
                                                         
                                                         _settings.GridColumns.First(a => a.Key.Equals(AttachedColumn.GetColumnName(column))).Value.IsSelected = AttachedColumn.GetSelected(column);
                                                         column.Visibility = (AttachedColumn.GetSelected(column) && AttachedColumn.GetSupported(column)) ? Visibility.Visible : Visibility.Collapsed;
                                                     }
                                                 });
        }

    }

    /// <summary>
    /// Column state stored in the settings and passed to the selection screen; the name is fixed at
    /// construction, it starts enabled, and it stays unselected at index 0 until set.
    /// </summary>
    [Serializable]
    public class GridColumn : IGridColumn
    {
        public GridColumn(string name)
        {
            ColumnName = name;
            IsEnabled = true;
        }

        public bool IsSelected { get; set; }

        public string ColumnName { get; private set; }

        public int DisplayIndex { get; set; }

        public bool IsEnabled { get; set; }
    }


}
