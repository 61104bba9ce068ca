/*
 * Plain data holder for an item's ID, name, department, category, new and used quantities and two
 * descriptions, with no behavior.
 */
using DBClasses;

namespace StoreClasses
{
    public class ItemSimple
    {
        public string ItemID { get; set; }
        public string Name { get; set; }
        public string Department { get; set; }
        public string Category { get; set; }
        public int NewQuantity { get; set; }
        public int UsedQuantity { get; set; }
        public string Description { get; set; }
        public string Description2 { get; set; }
    }
}
