using System;
using System.Collections.Generic;
using System.Linq;

namespace StoreClasses
{
    /// <summary>
    /// One booking (an Appointments row). For employee bookings ResourceID holds the employee's ID,
    /// for resource bookings the resource's name.
    /// </summary>
    public class AppointmentWrapper
    {
        public int AppointmentID { get; set; }
        public string CustomerID { get; set; }
        public string ItemID { get; set; }
        public string ResourceID { get; set; }
        public string Note { get; set; }
        public DateTime StartDateTime { get; set; }
        public DateTime EndDateTime { get; set; }
        public bool Invoiced { get; set; }
    }

    public class AppointmentManager
    {
        /// <summary>
        /// The bookings of these employees that overlap the period, by start. Null on any error.
        /// </summary>
        public List<AppointmentWrapper> GetEmployeeAppointments(DateTime StartDate, DateTime EndDate, List<string> EmployeeIDs)
        {
            try
            {
                return (from a in EntityUtility.getEntities().Appointments
                        where EmployeeIDs.Contains(a.EmployeeID) && a.StartDateTime < EndDate && a.EndDateTime > StartDate
                        orderby a.StartDateTime
                        select new AppointmentWrapper { AppointmentID = a.AppointmentID, CustomerID = a.CustomerID, ItemID = a.ItemID, ResourceID = a.EmployeeID, Note = a.Note, StartDateTime = a.StartDateTime, EndDateTime = a.EndDateTime, Invoiced = a.Invoiced }).ToList();
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// The bookings of resources that overlap the period, by start. Null on any error.
        /// </summary>
        public List<AppointmentWrapper> GetResourceAppointments(DateTime StartDate, DateTime EndDate)
        {
            try
            {
                return (from a in EntityUtility.getEntities().Appointments
                        where a.ResourceID != null && a.StartDateTime < EndDate && a.EndDateTime > StartDate
                        orderby a.StartDateTime
                        select new AppointmentWrapper { AppointmentID = a.AppointmentID, CustomerID = a.CustomerID, ItemID = a.ItemID, ResourceID = a.ResourceID, Note = a.Note, StartDateTime = a.StartDateTime, EndDateTime = a.EndDateTime, Invoiced = a.Invoiced }).ToList();
            }
            catch
            {
                return null;
            }
        }
    }

    /// <summary>
    /// A bookable resource (a Resources row), known by its name.
    /// </summary>
    public class ResourceWrapper
    {
        public string Name { get; set; }
    }

    public class ResourceManagement
    {
        /// <summary>
        /// Every resource, by name.
        /// </summary>
        public List<ResourceWrapper> GetResources()
        {
            return EntityUtility.getEntities().Resources.OrderBy(z => z.Name).Select(z => new ResourceWrapper { Name = z.Name }).ToList();
        }
    }

    /// <summary>
    /// One entry of an employee's work schedule (a Schedule row).
    /// </summary>
    public class ScheduleWrapper
    {
        public string EmployeeID { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
    }

    public class ScheduleManagement
    {
        /// <summary>
        /// The schedule entries of these employees that overlap the period, by start. Null on any
        /// error.
        /// </summary>
        public List<ScheduleWrapper> GetScheduleEntries(DateTime StartDate, DateTime EndDate, List<string> EmployeeIDs)
        {
            try
            {
                return (from s in EntityUtility.getEntities().Schedules
                        where EmployeeIDs.Contains(s.Cashier_ID) && s.StartDateTime < EndDate && s.EndDateTime > StartDate
                        orderby s.StartDateTime
                        select new ScheduleWrapper { EmployeeID = s.Cashier_ID, StartDate = s.StartDateTime.Value, EndDate = s.EndDateTime.Value }).ToList();
            }
            catch
            {
                return null;
            }
        }
    }
}
