/*
 * A department owning a set of Items and keeping each Item's Department reference and DepartmentID
 * in line with it. Adding to Items makes the item point here, and removing it clears that pointer
 * if it still points here. Changing DepartmentID rewrites every member's DepartmentID.
 */
using System.Collections.Specialized;
using POCO;
namespace CorpPOCO
{
    		public class Department : StateTracker
		{
            #region Primitive Properties
            private string _departmentID;
            public string DepartmentID
            {
                get { return _departmentID; }
                set
                {
                    // The field changes before the loop, so each Item's DepartmentID setter sees
                    // Department.DepartmentID already equal to the new value and keeps its link.
                    // Otherwise each item would detach and leave Items during the foreach over
                    // that same collection.
                    if (_departmentID != value)
                    {
                        _departmentID = value;
                        foreach (var item in Items)
                        {
                            item.DepartmentID = value;
                        }
                    }
                }
            }

            public string Name { get; set; }

            #endregion

            #region Navigation Properties
            private FixupCollection<Item> _items;
            public FixupCollection<Item> Items
            {
                get
                {
                    if (_items == null)
                    {
                        var newCollection = new FixupCollection<Item>();
                        newCollection.CollectionChanged += FixupItems;
                        _items = newCollection;
                    }
                    return _items;
                }
                set
                {
                    // Items already in an assigned collection are not fixed up; only later Add and
                    // Remove events reach FixupItems.
                    if (!ReferenceEquals(_items, value))
                    {
                        var previousValue = _items;
                        if (previousValue != null)
                        {
                            previousValue.CollectionChanged -= FixupItems;
                        }
                        _items = value;
                        if (value != null)
                        {
                            value.CollectionChanged += FixupItems;
                        }
                    }
                }
            }
            #endregion

            #region Association Fixup
            private void FixupItems(object sender, NotifyCollectionChangedEventArgs e)
            {
                if (e.NewItems != null)
                {
                    foreach (Item item in e.NewItems)
                    {
                        // The Item's Department setter calls back into Items.Add, which its
                        // Contains check skips, and copies this DepartmentID onto the item.
                        item.Department = this;
                    }
                }

                if (e.OldItems != null)
                {
                    foreach (Item item in e.OldItems)
                    {
                        if (ReferenceEquals(item.Department, this))
                        {
                            item.Department = null;
                        }
                    }
                }
            }
            #endregion

        }
}
