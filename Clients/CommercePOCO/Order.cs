using System;
using System.Collections.Generic;

namespace CommercePOCO
{
    /// <summary>
    /// An e-commerce order as the store server keeps it, with the shipments sent for it.
    /// </summary>
    public class Order
    {
        public int OrderID { get; set; }
        public DateTime DateOrdered { get; set; }
        public List<Shipment> Shipments { get; set; } = new List<Shipment>();
    }

    public class Shipment
    {
        public int ShipmentID { get; set; }
        public string Carrier { get; set; }
        public string TrackingNumber { get; set; }
    }
}
