/*
 * Lets a bound grid sort the list: ApplySortCore reorders the items by one property and records
 * what it sorted, and the Sort*Core properties report that state back.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace StoreClasses
{
    /// <summary>
    /// A binding list that a DataGridView can sort by clicking a column header: it sorts by the
    /// bound property, ascending or descending.
    /// </summary>
    public class SortableBindingList<T> : BindingList<T>
    {
        private bool isSorted;
        private ListSortDirection sortDirection;
        private PropertyDescriptor sortProperty;

        protected override bool SupportsSortingCore { get { return true; } }
        protected override bool IsSortedCore { get { return isSorted; } }
        protected override ListSortDirection SortDirectionCore { get { return sortDirection; } }
        protected override PropertyDescriptor SortPropertyCore { get { return sortProperty; } }

        protected override void ApplySortCore(PropertyDescriptor prop, ListSortDirection direction)
        {
            // Copied first because ClearItems below empties the underlying list.
            List<T> items = Items.ToList();
            // Ordered by the property's values with the default comparer, and equal items keep
            // their existing order.
            items = direction == ListSortDirection.Ascending ? items.OrderBy(z => prop.GetValue(z)).ToList() : items.OrderByDescending(z => prop.GetValue(z)).ToList();
            bool raise = RaiseListChangedEvents;
            // Events are paused while the items are re-added, so one Reset is raised at the end
            // instead of a change for each item.
            RaiseListChangedEvents = false;
            ClearItems();
            foreach (T item in items) Add(item);
            RaiseListChangedEvents = raise;
            sortProperty = prop;
            sortDirection = direction;
            isSorted = true;
            OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, -1));
        }

        /// <summary>
        /// Only clears the sort state; the items stay in their sorted order.
        /// </summary>
        protected override void RemoveSortCore()
        {
            isSorted = false;
            sortProperty = null;
        }
    }
}
