/*
 * Represents a vendor linked to items through three independent collections: Items, Items1 and
 * Items2. Each is tied to its own back-reference on Item: Vendor, Vendor1 and Vendor2. Each
 * collection is created on first read with a change handler attached. Adding an item sets the
 * matching back-reference to this vendor, and removing it clears that reference if it still points
 * here. A new VendorID is pushed only to the items in Items.
 */
using System.Collections.Specialized;

namespace CorpPOCO {
    public class Vendor : POCO.StateTracker
    {
        private string _vendorID;
        public string VendorID
        {
            get
            {
                return _vendorID;
            }
            set
            {
                // The new ID is stored before the loop, and only Items is walked. Items reached
                // solely through Items1 or Items2 keep whatever VendorID they had. Reading Items
                // here creates an empty collection if none exists.
                if (_vendorID != value)
                {
                    _vendorID = value;
    
                    foreach (Item item in Items)
                        item.VendorID = value;
                }
            }
        }

        public string FirstName { get; set; }

        public string LastName { get; set; }

        public string Company { get; set; }

        public string Address { get; set; }

        public string Address2 { get; set; }

        public string City { get; set; }

        public string State { get; set; }

        public string Zip { get; set; }

        public string Phone { get; set; }

        public string Phone2 { get; set; }

        public string Phone3 { get; set; }

        public string Fax { get; set; }

        public string Email { get; set; }

        public string Email2 { get; set; }

        public string TaxID { get; set; }

        public string Terms { get; set; }

        public decimal? Commission { get; set; }

        public decimal? Rent { get; set; }

        public decimal DefaultDiscount { get; set; }

        public bool UseDiscount { get; set; }

        private FixupCollection<Item> _items;
        public FixupCollection<Item> Items
        {
            get
            {
                // The handler is attached when the collection is created, so adds and removes
                // through any later reference to it keep Item.Vendor in step.
                if (_items == null)
                {
                    _items = new FixupCollection<Item>();
                    _items.CollectionChanged += FixupItems;
                }
                return _items;
            }
            set
            {
                // Swapping collections only moves the handler. Items already in the old or new
                // collection keep their Vendor back-reference until a later change event arrives
                // on the new collection.
                if (!ReferenceEquals(_items, value))
                {
                    if (_items != null)
                    {
                        _items.CollectionChanged -= FixupItems;
                    }
                    _items = value;
                    if (value != null)
                    {
                        value.CollectionChanged += FixupItems;
                    }
                }
            }
        }

        private FixupCollection<Item> _items1;
        public FixupCollection<Item> Items1
        {
            get
            {
                // Same lazy creation as Items, but this collection's handler maintains
                // Item.Vendor1 instead of Item.Vendor.
                if (_items1 == null)
                {
                    _items1 = new FixupCollection<Item>();
                    _items1.CollectionChanged += FixupItems1;
                }
                return _items1;
            }
            set
            {
                if (!ReferenceEquals(_items1, value))
                {
                    if (_items1 != null)
                    {
                        _items1.CollectionChanged -= FixupItems1;
                    }
                    _items1 = value;
                    if (value != null)
                    {
                        value.CollectionChanged += FixupItems1;
                    }
                }
            }
        }

        private FixupCollection<Item> _items2;
        public FixupCollection<Item> Items2
        {
            get
            {
                // Backs Item.Vendor2; each of the three handlers sets only its own back-reference
                // on Item.
                if (_items2 == null)
                {
                    _items2 = new FixupCollection<Item>();
                    _items2.CollectionChanged += FixupItems2;
                }
                return _items2;
            }
            set
            {
                if (!ReferenceEquals(_items2, value))
                {
                    if (_items2 != null)
                    {
                        _items2.CollectionChanged -= FixupItems2;
                    }
                    _items2 = value;
                    if (value != null)
                    {
                        value.CollectionChanged += FixupItems2;
                    }
                }
            }
        }

        private void FixupItems(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Added items are cast to Item and pointed at this vendor. Removed items are cleared
            // only when Vendor still refers to this instance, so an item already moved to another
            // vendor stays with it. An event carrying neither list changes nothing.
            if (e.NewItems != null)
            {
                foreach (object item in e.NewItems)
                {
                    ((Item)item).Vendor = this;
                }
            }

            if (e.OldItems != null)
            {
                foreach (Item item in e.OldItems)
                {
                    if (ReferenceEquals(item.Vendor, this))
                    {
                        item.Vendor = null;
                    }
                }
            }
        }

        private void FixupItems1(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Same rules as FixupItems, applied to Item.Vendor1 for changes to Items1.
            if (e.NewItems != null)
            {
                foreach (object item in e.NewItems)
                {
                    ((Item)item).Vendor1 = this;
                }
            }

            if (e.OldItems != null)
            {
                foreach (Item item in e.OldItems)
                {
                    if (ReferenceEquals(item.Vendor1, this))
                    {
                        item.Vendor1 = null;
                    }
                }
            }
        }

        private void FixupItems2(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Same rules as FixupItems, applied to Item.Vendor2 for changes to Items2.
            if (e.NewItems != null)
            {
                foreach (object item in e.NewItems)
                {
                    ((Item)item).Vendor2 = this;
                }
            }

            if (e.OldItems != null)
            {
                foreach (Item item in e.OldItems)
                {
                    if (ReferenceEquals(item.Vendor2, this))
                    {
                        item.Vendor2 = null;
                    }
                }
            }
        }

    }

}
