using System;
using System.Collections.Generic;
using System.Linq;

namespace StoreClasses
{
    /// <summary>
    /// Holds one vendor (a Vendors row), shown in combo boxes by company name or by number.
    /// </summary>
    public class VendorWrapper
    {
        public string VendorNumber;
        public string FirstName;
        public string LastName;
        public string Company;
        public string Phone;
        public bool ShowVendorByDescription;

        public VendorWrapper()
        {
        }

        /// <summary>
        /// Loads the vendor whose number matches without regard to case; an unknown number leaves
        /// the fields null.
        /// </summary>
        public VendorWrapper(string VendorNumber, bool ShowVendorByDescription)
        {
            this.ShowVendorByDescription = ShowVendorByDescription;
            var v = EntityUtility.getEntities().Vendors.FirstOrDefault(z => z.Vendor_Number.ToUpper() == VendorNumber.ToUpper());
            if (v != null)
            {
                this.VendorNumber = v.Vendor_Number;
                FirstName = v.First_Name;
                LastName = v.Last_Name;
                Company = v.Company;
                Phone = v.Phone;
            }
        }

        /// <summary>
        /// Returns Company or VendorNumber, as set by ShowVendorByDescription.
        /// </summary>
        public override string ToString()
        {
            if (ShowVendorByDescription == true)
            {
                return Company;
            }
            else
            {
                return VendorNumber;
            }
        }
    }

    public class VendorManagement
    {
        StoreClasses.Models.esc_v20Entities1 db = EntityUtility.getEntities();

        /// <summary>
        /// Loads every vendor, sorted by company or by number depending on the flag. Returns null on
        /// any error.
        /// </summary>
        public List<VendorWrapper> GetAllVendors(bool ShowVendorByDescription)
        {
            try
            {
                List<VendorWrapper> rtList = db.Vendors.Select(z => new VendorWrapper { VendorNumber = z.Vendor_Number, FirstName = z.First_Name, LastName = z.Last_Name, Company = z.Company, Phone = z.Phone, ShowVendorByDescription = ShowVendorByDescription }).ToList();
                if (ShowVendorByDescription == true)
                {
                    return rtList.OrderBy(z => z.Company).ToList();
                }
                return rtList.OrderBy(z => z.VendorNumber).ToList();
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
