/*
 * Observable collection that skips inserting an item it already contains. It clears by removing
 * items one at a time, so each removal notifies with OldItems.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace CorpPOCO
{
    public class FixupCollection<T> : ObservableCollection<T>
    {
        protected override void ClearItems()
        {
            // Copies into a list first, since removing items while enumerating this collection
            // itself would throw.
            new List<T>(this).ForEach(t => Remove(t));
        }

        protected override void InsertItem(int index, T item)
        {
            if (!Contains(item))
            {
                base.InsertItem(index, item);
            }
        }
    } 
}
