/*
 * Plain value holders for scheduling. A ScheduleResource names a bookable employee or resource, an
 * AvailableTime gives a window on a day for a resource, and an Appointment ties a time span to a
 * resource, a customer and an item, with a note, an invoiced flag and a numeric ID. Appointment
 * links to its resource, customer and item by object reference, while AvailableTime refers to its
 * resource only by ID string. None of the types validate or compute anything.
 */
using System;

namespace Scheduler
{
    /// <summary>
    /// The scheduling types SchedulerUtility builds from the store's employees, resources and
    /// appointments: who can be booked, when they are available, and the bookings.
    /// </summary>
    public enum ScheduleTypes
    {
        Employee,
        Resource
    }

    public class ScheduleResource
    {
        public string ID { get; set; }
        public string Name { get; set; }
        public ScheduleTypes Type { get; set; }

        public ScheduleResource(string ID, string Name, ScheduleTypes Type)
        {
            this.ID = ID;
            this.Name = Name;
            this.Type = Type;
        }
    }

    public class AvailableTime
    {
        /// <summary>
        /// Nothing here checks Day's range or that StartTime comes before EndTime.
        /// </summary>
        public int Day { get; set; }
        public DateTime StartTime { get; set; }
        public DateTime EndTime { get; set; }
        /// <summary>
        /// This matches ScheduleResource.ID as a string, so pairing a window with its resource is
        /// left to the reader of these objects.
        /// </summary>
        public string ResourceID { get; set; }
    }

    public class Customer
    {
        public string ID { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
    }

    public class Item
    {
        public string ID { get; set; }
        public string Name { get; set; }
    }

    public class Appointment
    {
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public ScheduleResource Resource { get; set; }
        public Customer Customer { get; set; }
        public Item Item { get; set; }
        public string Note { get; set; }
        public bool Invoiced { get; set; }
        /// <summary>
        /// The appointment ID is an int, unlike the string IDs of resources, customers and items.
        /// </summary>
        public int ID { get; set; }
        /// <summary>
        /// Bookings of the same resource at the same time, once counted.
        /// </summary>
        public int ConflictCount { get; set; }

        /// <summary>
        /// ConflictCount is not a parameter, so it starts at zero and must be set separately.
        /// </summary>
        public Appointment(DateTime StartDate, DateTime EndDate, ScheduleResource Resource, Customer Customer, Item Item, string Note, bool Invoiced, int ID)
        {
            this.StartDate = StartDate;
            this.EndDate = EndDate;
            this.Resource = Resource;
            this.Customer = Customer;
            this.Item = Item;
            this.Note = Note;
            this.Invoiced = Invoiced;
            this.ID = ID;
        }
    }
}
