/*
 * Holds one item's stock and scanned counts, kept separately for new and used units, and works out
 * each shortfall when read.
 */
using System;

namespace StoreClasses
{
    public class InventoryScan
    {
        public string ItemID { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }
        public CategoryWrapper Category { get; set; }
        public DepartmentWrapper Department { get; set; }
        public Int32 NewInStock { get; set; }
        public Int32 NewScanned { get; set; }
        /// <summary>
        /// Stock minus scanned, recomputed on every read: 10 in stock and 7 scanned gives 3, while
        /// 12 scanned gives -2.
        /// </summary>
        public Int32 NewDifference
        {
            get
            {
                return this.NewInStock - this.NewScanned;
            }
        }
        public Int32 UsedInStock { get; set; }
        public Int32 UsedScanned { get; set; }
        public Int32 UsedDifference
        {
            get
            {
                return this.UsedInStock - this.UsedScanned;
            }
        }
    }
}
