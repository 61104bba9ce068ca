/*
 * A stock item with identifiers, pricing, vendor and preorder fields. It links to one Category,
 * one Department and up to three Vendors, and owns ItemMinMaxes and ItemStoreInformations. Each
 * single link has a key property and a reference property kept in step: assigning the reference
 * moves this item between the owners' collections and copies the owner's id, while assigning a key
 * the linked owner does not carry drops the reference. The shared _settingFK flag marks a running
 * key setter, so the vendor fixups do not null out the key that setter is about to store.
 */
using System;
using System.Collections.Specialized;
using POCO;
namespace CorpPOCO
{	
    		public class Item : StateTracker
		{	    
            #region Primitive Properties
            private string _itemID;
            public string ItemID
            {
                get { return _itemID; }
                set
                {
                    // Stores the value only when it changes. Nothing here passes ItemID on to
                    // ItemMinMaxes or ItemStoreInformations.
                    if (_itemID != value)
                    {
                        _itemID = value;
                    }
                }
            }

            public string ItemID2 { get; set; }

            public string ItemID3 { get; set; }

            public string Name { get; set; }

            public string Description { get; set; }

            public string Description2 { get; set; }

            public string Manufacturer { get; set; }

            public string Manufacturer2 { get; set; }

    		private string _departmentID;
            public string DepartmentID
            {
                get { return _departmentID; }
                set
                {
                    try
                    {
                        // The flag is raised before the comparison and lowered in finally, so it
                        // is cleared even if the Department setter throws. Only the vendor fixups
                        // read it; FixupDepartment does not.
                        _settingFK = true;
                        if (_departmentID != value)
                        {
                            // Example: an item is linked to Department "D1". Setting DepartmentID
                            // to "D2" clears Department, which removes the item from D1's Items,
                            // then stores "D2". Setting it to "D1" keeps the link.
                            if (Department != null && Department.DepartmentID != value)
                            {
                                Department = null;
                            }
                            _departmentID = value;
                        }
                    }
                    finally
                    {
                        _settingFK = false;
                    }
                }
            }
            private string _categoryID;
            public string CategoryID
            {
                get { return _categoryID; }
                set
                {
                    try
                    {
                        _settingFK = true;
                        if (_categoryID != value)
                        {
                            // Same order as DepartmentID: detach a Category whose id differs, then
                            // store the key.
                            if (Category != null && Category.CategoryID != value)
                            {
                                Category = null;
                            }
                            _categoryID = value;
                        }
                    }
                    finally
                    {
                        _settingFK = false;
                    }
                }
            }
            public string Location { get; set; }

            public bool Service { get; set; }

            public bool Rated { get; set; }

            public bool Returnable { get; set; }

            public bool Online { get; set; }

            public decimal NewMin { get; set; }

            public decimal ReorderQuantity { get; set; }

            public bool Preorder { get; set; }

            public DateTime? PreorderDate { get; set; }

            public decimal? PreorderMinPayment { get; set; }

            public DateTime? StreetDate { get; set; }

            public DateTime? CutOutDate { get; set; }

            public bool SerialNumbered { get; set; }

            public decimal Cost { get; set; }

            public decimal Price { get; set; }

            public decimal RetailPrice { get; set; }

            public decimal UsedMax { get; set; }

            public decimal UsedCost { get; set; }

            public decimal UsedPrice { get; set; }

            public decimal UsedPrice2 { get; set; }

            public decimal TradeinPrice { get; set; }

            public decimal TradeinPrice2 { get; set; }

            public decimal TradeinPriceCash { get; set; }

            public decimal TradeinPriceCash2 { get; set; }

            public string Note { get; set; }

            private string _vendorID;
            public string VendorID
            {
                get { return _vendorID; }
                set
                {
                    try
                    {
                        // While the flag is up, clearing Vendor below reaches FixupVendor with
                        // Vendor null and its else branch is skipped, so VendorID is not set to
                        // null before this setter stores the new value.
                        _settingFK = true;
                        if (_vendorID != value)
                        {
                            // Example: with Vendor "V1" linked, setting VendorID to "V2" raises
                            // the flag and clears Vendor. FixupVendor removes the item from V1's
                            // Items and skips the null assignment, then "V2" is stored with Vendor
                            // left null.
                            if (Vendor != null && Vendor.VendorID != value)
                            {
                                Vendor = null;
                            }
                            _vendorID = value;
                        }
                    }
                    finally
                    {
                        // Lowered in finally so it cannot stay raised after an exception, which
                        // would stop later direct Vendor = null assignments from clearing
                        // VendorID.
                        _settingFK = false;
                    }
                }
            }

            private string _vendorID2;
            public string VendorID2
            {
                get { return _vendorID2; }
                set
                {
                    try
                    {
                        _settingFK = true;
                        if (_vendorID2 != value)
                        {
                            // VendorID2 pairs with Vendor1 and with Items1 on the Vendor;
                            // VendorID3 pairs with Vendor2 and Items2.
                            if (Vendor1 != null && Vendor1.VendorID != value)
                            {
                                Vendor1 = null;
                            }
                            _vendorID2 = value;
                        }
                    }
                    finally
                    {
                        _settingFK = false;
                    }
                }
            }

            private string _vendorID3;
            public string VendorID3
            {
                get { return _vendorID3; }
                set
                {
                    try
                    {
                        _settingFK = true;
                        if (_vendorID3 != value)
                        {
                            if (Vendor2 != null && Vendor2.VendorID != value)
                            {
                                Vendor2 = null;
                            }
                            _vendorID3 = value;
                        }
                    }
                    finally
                    {
                        _settingFK = false;
                    }
                }
            }

            public string VendorPartNum { get; set; }

            public string VendorPartNum2 { get; set; }

            public string VendorPartNum3 { get; set; }

            public decimal? VendorCost { get; set; }

            public decimal? VendorCost2 { get; set; }

            public decimal? VendorCost3 { get; set; }

            public decimal? VendorDiscount { get; set; }

            public decimal? VendorDiscount2 { get; set; }

            public decimal? VendorDiscount3 { get; set; }

            public bool? UseVendorDiscount { get; set; }

            public string CustomerDisplay1 { get; set; }

            public string CustomerDisplay2 { get; set; }

            public string LocationCreated { get; set; }

            /// <summary>
            /// Non-nullable, so an item that never had it set carries DateTime.MinValue. The
            /// preorder, street and cut-out dates are nullable instead.
            /// </summary>
            public DateTime DateCreated { get; set; }

            public int? PriceChangeTaskID { get; set; }

            public bool Active { get; set; }

            public decimal? Weight { get; set; }

            public decimal NewMax { get; set; }

            public decimal UsedMin { get; set; }


            #endregion

            #region Navigation Properties
            private Category _category;
            public Category Category
            {
                get { return _category; }
                set
                {
                    // The reference guard ends the round trip: FixupCategory's Items.Add raises
                    // FixupItems, which sets this property to the same Category and returns at
                    // once.
                    if (!ReferenceEquals(_category, value))
                    {
                        var previousValue = _category;
                        _category = value;
                        FixupCategory(previousValue);
                    }
                }
            }
            private Department _department;
            public Department Department
            {
                get { return _department; }
                set
                {
                    // Same pattern as Category: store the new reference, then let FixupDepartment
                    // move the item between Items collections.
                    if (!ReferenceEquals(_department, value))
                    {
                        var previousValue = _department;
                        _department = value;
                        FixupDepartment(previousValue);
                    }
                }
            }
            private FixupCollection<ItemMinMax> _itemMinMaxes;
            public FixupCollection<ItemMinMax> ItemMinMaxes
            {
                get
                {
                    // Created lazily with FixupItemMinMaxes attached, so reading it never returns
                    // null.
                    if (_itemMinMaxes == null)
                    {
                        var newCollection = new FixupCollection<ItemMinMax>();
                        newCollection.CollectionChanged += FixupItemMinMaxes;
                        _itemMinMaxes = newCollection;
                    }
                    return _itemMinMaxes;
                }
                set
                {
                    // Swapping the collection moves only the handler; this setter gives no Item
                    // fixup to members already in the new collection.
                    if (!ReferenceEquals(_itemMinMaxes, value))
                    {
                        var previousValue = _itemMinMaxes;
                        if (previousValue != null)
                        {
                            previousValue.CollectionChanged -= FixupItemMinMaxes;
                        }
                        _itemMinMaxes = value;
                        if (value != null)
                        {
                            value.CollectionChanged += FixupItemMinMaxes;
                        }
                    }
                }
            }
            private Vendor _vendor;
            public Vendor Vendor
            {
                get { return _vendor; }
                set
                {
                    // After storing the new reference, FixupVendor removes this item from the old
                    // Vendor's Items and adds it to the new one's. The guard skips all of that
                    // when the same Vendor is assigned again.
                    if (!ReferenceEquals(_vendor, value))
                    {
                        var previousValue = _vendor;
                        _vendor = value;
                        FixupVendor(previousValue);
                    }
                }
            }
            private Vendor _vendor1;
            public Vendor Vendor1
            {
                get { return _vendor1; }
                set
                {
                    if (!ReferenceEquals(_vendor1, value))
                    {
                        var previousValue = _vendor1;
                        _vendor1 = value;
                        FixupVendor1(previousValue);
                    }
                }
            }
            private Vendor _vendor2;
            public Vendor Vendor2
            {
                get { return _vendor2; }
                set
                {
                    if (!ReferenceEquals(_vendor2, value))
                    {
                        var previousValue = _vendor2;
                        _vendor2 = value;
                        FixupVendor2(previousValue);
                    }
                }
            }
            private FixupCollection<ItemStoreInformation> _itemStoreInformations;
            public FixupCollection<ItemStoreInformation> ItemStoreInformations
            {
                get
                {
                    if (_itemStoreInformations == null)
                    {
                        var newCollection = new FixupCollection<ItemStoreInformation>();
                        newCollection.CollectionChanged += FixupItemStoreInformations;
                        _itemStoreInformations = newCollection;
                    }
                    return _itemStoreInformations;
                }
                set
                {
                    if (!ReferenceEquals(_itemStoreInformations, value))
                    {
                        var previousValue = _itemStoreInformations;
                        if (previousValue != null)
                        {
                            previousValue.CollectionChanged -= FixupItemStoreInformations;
                        }
                        _itemStoreInformations = value;
                        if (value != null)
                        {
                            value.CollectionChanged += FixupItemStoreInformations;
                        }
                    }
                }
            }
            #endregion

            /// <summary>
            /// True only while one of the key setters is running. FixupVendor, FixupVendor1 and
            /// FixupVendor2 read it to tell a detach caused by a key change from a direct Vendor =
            /// null.
            /// </summary>
            private bool _settingFK;

            #region Association Fixup
            /// <summary>
            /// Setting Category to null removes this item from the old Category's Items but keeps
            /// CategoryID, since there is no else branch here as in the vendor fixups.
            /// </summary>
            private void FixupCategory(Category previousValue)
            {
                if (previousValue != null && previousValue.Items.Contains(this))
                {
                    previousValue.Items.Remove(this);
                }

                if (Category != null)
                {
                    if (!Category.Items.Contains(this))
                    {
                        Category.Items.Add(this);
                    }
                    // When the Category already carries this key, such as after its own CategoryID
                    // cascade, the ids match and no setter runs.
                    if (CategoryID != Category.CategoryID)
                    {
                        CategoryID = Category.CategoryID;
                    }
                }
            }

            /// <summary>
            /// Mirrors FixupCategory for Department and its Items; clearing Department keeps
            /// DepartmentID.
            /// </summary>
            private void FixupDepartment(Department previousValue)
            {
                if (previousValue != null && previousValue.Items.Contains(this))
                {
                    previousValue.Items.Remove(this);
                }

                if (Department != null)
                {
                    if (!Department.Items.Contains(this))
                    {
                        Department.Items.Add(this);
                    }
                    if (DepartmentID != Department.DepartmentID)
                    {
                        DepartmentID = Department.DepartmentID;
                    }
                }
            }

            /// <summary>
            /// Trace: assigning Vendor = null from outside removes the item from the old Vendor's
            /// Items. Because _settingFK is false, it also sets VendorID to null, and that nested
            /// setter finds Vendor already null and only stores null.
            /// </summary>
            private void FixupVendor(Vendor previousValue)
            {
                if (previousValue != null && previousValue.Items.Contains(this))
                {
                    previousValue.Items.Remove(this);
                }

                // A newly linked Vendor gets this item in its Items if missing and has its
                // VendorID copied here. That assignment runs the key setter, which sees the same
                // Vendor carrying the value and keeps the link.
                if (Vendor != null)
                {
                    if (!Vendor.Items.Contains(this))
                    {
                        Vendor.Items.Add(this);
                    }
                    if (VendorID != Vendor.VendorID)
                    {
                        VendorID = Vendor.VendorID;
                    }
                }
                else if (!_settingFK)
                {
                    // Reached only for a direct null assignment. When VendorID's own setter caused
                    // the detach, the flag is up and the new id being stored survives.
                    VendorID = null;
                }
            }

            /// <summary>
            /// Same steps as FixupVendor for the second vendor slot, using Items1 on the Vendor and
            /// VendorID2 on this item.
            /// </summary>
            private void FixupVendor1(Vendor previousValue)
            {
                if (previousValue != null && previousValue.Items1.Contains(this))
                {
                    previousValue.Items1.Remove(this);
                }

                if (Vendor1 != null)
                {
                    if (!Vendor1.Items1.Contains(this))
                    {
                        Vendor1.Items1.Add(this);
                    }
                    if (VendorID2 != Vendor1.VendorID)
                    {
                        VendorID2 = Vendor1.VendorID;
                    }
                }
                else if (!_settingFK)
                {
                    VendorID2 = null;
                }
            }

            /// <summary>
            /// Third vendor slot, using Items2 on the Vendor and VendorID3 here.
            /// </summary>
            private void FixupVendor2(Vendor previousValue)
            {
                if (previousValue != null && previousValue.Items2.Contains(this))
                {
                    previousValue.Items2.Remove(this);
                }

                if (Vendor2 != null)
                {
                    if (!Vendor2.Items2.Contains(this))
                    {
                        Vendor2.Items2.Add(this);
                    }
                    if (VendorID3 != Vendor2.VendorID)
                    {
                        VendorID3 = Vendor2.VendorID;
                    }
                }
                else if (!_settingFK)
                {
                    VendorID3 = null;
                }
            }

            /// <summary>
            /// Points each added ItemMinMax at this item and clears Item on removed entries that
            /// still point here; entries moved to another Item are left alone.
            /// </summary>
            private void FixupItemMinMaxes(object sender, NotifyCollectionChangedEventArgs e)
            {
                if (e.NewItems != null)
                {
                    foreach (ItemMinMax item in e.NewItems)
                    {
                        item.Item = this;
                    }
                }

                if (e.OldItems != null)
                {
                    foreach (ItemMinMax item in e.OldItems)
                    {
                        if (ReferenceEquals(item.Item, this))
                        {
                            item.Item = null;
                        }
                    }
                }
            }

            /// <summary>
            /// Same handling for ItemStoreInformations. Clear on the FixupCollection sends one
            /// removal event per entry, so every cleared entry reaches the OldItems loop.
            /// </summary>
            private void FixupItemStoreInformations(object sender, NotifyCollectionChangedEventArgs e)
            {
                if (e.NewItems != null)
                {
                    foreach (ItemStoreInformation item in e.NewItems)
                    {
                        item.Item = this;
                    }
                }

                if (e.OldItems != null)
                {
                    foreach (ItemStoreInformation item in e.OldItems)
                    {
                        if (ReferenceEquals(item.Item, this))
                        {
                            item.Item = null;
                        }
                    }
                }
            }
            #endregion

        }
}
