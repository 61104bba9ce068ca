/*
 * A category that owns a set of Items and keeps each Item's Category reference and CategoryID in
 * step with it. Adding an Item to Items makes it point here, and removing it clears that pointer.
 * Changing CategoryID pushes the new value to every member.
 */
using System.Collections.Specialized;
using POCO;
namespace CorpPOCO
{
    		public class Category : StateTracker
		{
            #region Primitive Properties
            private string _categoryID;
            public string CategoryID
            {
                get { return _categoryID; }
                set
                {
                    // The field is written before the loop, so each Item's CategoryID setter finds
                    // Category.CategoryID already equal to the new value and keeps its link. In
                    // the other order each item would detach and leave Items while the loop
                    // enumerates it. Example: changing "A" to "B" sets each item's CategoryID to
                    // "B" and leaves it in Items.
                    if (_categoryID != value)
                    {
                        _categoryID = value;
                        foreach (var item in Items)
                        {
                            item.CategoryID = value;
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
                // Built on first read with FixupItems attached, so the getter never returns null;
                // a null assignment is replaced by a new empty collection on the next read.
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
                    // Moves the FixupItems handler to the new collection. Items already inside
                    // that collection raise no event here, so this setter does not set their
                    // Category.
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
                        item.Category = this;
                    }
                }

                if (e.OldItems != null)
                {
                    foreach (Item item in e.OldItems)
                    {
                        // Only clears a back-reference that still points here, so an Item already
                        // moved to another Category keeps that link.
                        if (ReferenceEquals(item.Category, this))
                        {
                            item.Category = null;
                        }
                    }
                }
            }
            #endregion

        }
}
