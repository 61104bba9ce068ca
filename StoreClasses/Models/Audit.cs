/*
 * Holds one audit record: who changed a value, from which station and when, which table and field,
 * the old and new values as text, the item and a justification.
 */
using System;

namespace StoreClasses.Models
{
    public class Audit
    {
        public int AuditID { get; set; }
        public string Cashier_ID { get; set; }
        public string Station_ID { get; set; }
        public DateTime Date_Time { get; set; }
        public string Table_Modified { get; set; }
        public string Field_Modified { get; set; }
        public string Original_Value { get; set; }
        public string New_Value { get; set; }
        public string ItemNum { get; set; }
        public string ItemName { get; set; }
        public string Justification { get; set; }
    }
}
