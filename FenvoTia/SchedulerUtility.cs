/*
 * Turns store configuration and stored records into the scheduler's types: resources, available
 * time slots and appointments, plus checks for overlap and duty hours. The store's ScheduleType
 * decides whether resources are employees shown on the schedule or named resources, and that
 * choice runs through GetResources, GetAvailableTimes and GetAppointments alike. When the labor
 * scheduler is on for employees, available time comes from their schedule entries; otherwise each
 * day's store hours are given to every resource. GetConflicts and WithinDutyHours let callers test
 * a new appointment against existing bookings and against those slots.
 */
using System;
using System.Collections.Generic;
using StoreClasses;
using SC = Scheduler;
using System.Linq;
using System.Windows.Forms;

namespace FenvoTia
{
    public static class SchedulerUtility
    {
        /// <summary>
        /// Only employees flagged ShowOnSchedule become schedule resources, and this same list
        /// decides whose appointments GetAppointments loads in the employee mode.
        /// </summary>
        public static List<EmployeeWrapper> GetEmployees()
        {
            EmployeeManagement manager = new EmployeeManagement();
            return manager.GetAllEmployees().Where(e => e.ShowOnSchedule == true).ToList();
        }

        /// <summary>
        /// Employee resources use EmployeeID as ID and "First Last" as display name; named
        /// resources use Name for both, so resource slots and appointments are matched by name.
        /// </summary>
        public static List<SC.ScheduleResource> GetResources(StoreWrapper store)
        {
            if (store.ScheduleType == (int)SC.ScheduleTypes.Employee)
            {
                List<EmployeeWrapper> employees = GetEmployees();
                return employees.Select(e => new SC.ScheduleResource(e.EmployeeID, e.FirstName + " " + e.LastName, SC.ScheduleTypes.Employee)).ToList();
            }
            else
            {
                ResourceManagement manager = new ResourceManagement();
                List<ResourceWrapper> resources = manager.GetResources();
                return resources.Select(r => new SC.ScheduleResource(r.Name, r.Name, SC.ScheduleTypes.Resource)).ToList();
            }
        }

        /// <summary>
        /// Builds each time by appending the day's store hours text to the short date string and
        /// parsing the result in the current culture, so both parts must be in a form
        /// DateTime.Parse accepts. Any parse failure returns null instead of throwing, and
        /// GetAvailableTimes then skips that day.
        /// </summary>
        public static Tuple<DateTime, DateTime> GetOperatingHours(DateTime d, StoreWrapper store)
        {
            try
            {
                DateTime open = d;
                DateTime close = d;
                switch (d.DayOfWeek)
                {
                    case DayOfWeek.Sunday:
                        open = DateTime.Parse(d.ToShortDateString() + " " + store.HoursStartSun);
                        close = DateTime.Parse(d.ToShortDateString() + " " + store.HoursCloseSun);
                        break;
                    case DayOfWeek.Monday:
                        open = DateTime.Parse(d.ToShortDateString() + " " + store.HoursStartMon);
                        close = DateTime.Parse(d.ToShortDateString() + " " + store.HoursCloseMon);
                        break;
                    case DayOfWeek.Tuesday:
                        open = DateTime.Parse(d.ToShortDateString() + " " + store.HoursStartTue);
                        close = DateTime.Parse(d.ToShortDateString() + " " + store.HoursCloseTue);
                        break;
                    case DayOfWeek.Wednesday:
                        open = DateTime.Parse(d.ToShortDateString() + " " + store.HoursStartWed);
                        close = DateTime.Parse(d.ToShortDateString() + " " + store.HoursCloseWed);
                        break;
                    case DayOfWeek.Thursday:
                        open = DateTime.Parse(d.ToShortDateString() + " " + store.HoursStartThu);
                        close = DateTime.Parse(d.ToShortDateString() + " " + store.HoursCloseThu);
                        break;
                    case DayOfWeek.Friday:
                        open = DateTime.Parse(d.ToShortDateString() + " " + store.HoursStartFri);
                        close = DateTime.Parse(d.ToShortDateString() + " " + store.HoursCloseFri);
                        break;
                    case DayOfWeek.Saturday:
                        open = DateTime.Parse(d.ToShortDateString() + " " + store.HoursStartSat);
                        close = DateTime.Parse(d.ToShortDateString() + " " + store.HoursCloseSat);
                        break;
                }
                return new Tuple<DateTime, DateTime>(open, close);
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Returns one slot per resource per day, or the employees' labor schedule entries, for the
        /// range from StartDate up to but not including EndDate's day.
        /// </summary>
        public static List<SC.AvailableTime> GetAvailableTimes(DateTime StartDate, DateTime EndDate, StoreWrapper store)
        {
            List<SC.AvailableTime> result = new List<SC.AvailableTime>();
            List<SC.ScheduleResource> resources = GetResources(store);
            // Only employee mode with the labor scheduler uses schedule entries; a null result
            // leaves the list empty. Day is the day of the month of the entry's start.
            if (store.ScheduleType == (int)SC.ScheduleTypes.Employee && store.UseLaborScheduler)
            {
                List<string> ids = resources.Select(e => e.ID).ToList();
                ScheduleManagement manager = new ScheduleManagement();
                List<ScheduleWrapper> schedules = manager.GetScheduleEntries(StartDate, EndDate, ids);
                if (schedules != null) result = schedules.Select(s => new SC.AvailableTime { Day = s.StartDate.Day, StartTime = s.StartDate, EndTime = s.EndDate, ResourceID = s.EmployeeID }).ToList();
            }
            else
            {
                DateTime schedDay = StartDate.Date;
                // The end day is excluded: StartDate on the 3rd and EndDate on the 5th gives 2, so
                // the 3rd and 4th are processed; equal dates give 0 and an empty list.
                int daysToProcess = (EndDate.Date - StartDate.Date).Days;
                for (int i = 1; i <= daysToProcess; i++)
                {
                    Tuple<DateTime, DateTime> hours = GetOperatingHours(schedDay, store);
                    // A day whose hours fail to parse adds no slots for any resource.
                    if (hours != null)
                    {
                        foreach (SC.ScheduleResource res in resources)
                        {
                            result.Add(new SC.AvailableTime
                            {
                                Day = schedDay.Day,
                                StartTime = hours.Item1,
                                EndTime = hours.Item2,
                                ResourceID = res.ID
                            });
                        }
                    }
                    schedDay = schedDay.AddDays(1);
                }
            }
            return result;
        }

        /// <summary>
        /// Converts stored appointments in the range to scheduler appointments, attaching customer,
        /// item and resource details built from each record's IDs. Any exception in the whole load
        /// yields an empty list, not a partial one.
        /// </summary>
        public static List<SC.Appointment> GetAppointments(DateTime StartDate, DateTime EndDate, StoreWrapper store)
        {
            try
            {
                List<AppointmentWrapper> apptWrappers;
                List<SC.Appointment> result = new List<SC.Appointment>();
                if (store.ScheduleType == (int)SC.ScheduleTypes.Employee)
                {
                    List<EmployeeWrapper> employees = GetEmployees();
                    // Only appointments of employees shown on the schedule are requested.
                    apptWrappers = new AppointmentManager().GetEmployeeAppointments(StartDate, EndDate, employees.Select(e => e.EmployeeID).ToList());
                    if (apptWrappers != null)
                    {
                        foreach (AppointmentWrapper aw in apptWrappers)
                        {
                            CustomerWrapper customer = new CustomerWrapper(aw.CustomerID);
                            ItemWrapper item = new ItemWrapper(aw.ItemID, null);
                            EmployeeWrapper res = new EmployeeWrapper(aw.ResourceID);
                            SC.Appointment appt = new SC.Appointment(
                            aw.StartDateTime, aw.EndDateTime, new SC.ScheduleResource(res.EmployeeID, res.FirstName + " " + res.LastName, SC.ScheduleTypes.Employee),
                            new SC.Customer { ID = customer.CustomerID, FirstName = customer.FirstName, LastName = customer.LastName },
                            new SC.Item { ID = item.ItemID, Name = item.ItemName },
                            aw.Note,
                            aw.Invoiced,
                            aw.AppointmentID);
                            result.Add(appt);
                        }
                    }
                }
                else
                {
                    apptWrappers = new AppointmentManager().GetResourceAppointments(StartDate, EndDate);
                    if (apptWrappers != null)
                    {
                        foreach (AppointmentWrapper aw in apptWrappers)
                        {
                            CustomerWrapper customer = new CustomerWrapper(aw.CustomerID);
                            ItemWrapper item = new ItemWrapper(aw.ItemID, null);
                            // Resource appointments carry the resource name as their ResourceID,
                            // so no lookup is needed and the name serves as both ID and display
                            // name.
                            ResourceWrapper res = new ResourceWrapper { Name = aw.ResourceID };
                            SC.Appointment appt = new SC.Appointment(
                            aw.StartDateTime, aw.EndDateTime, new SC.ScheduleResource(res.Name, res.Name, SC.ScheduleTypes.Resource),
                            new SC.Customer { ID = customer.CustomerID, FirstName = customer.FirstName, LastName = customer.LastName },
                            new SC.Item { ID = item.ItemID, Name = item.ItemName },
                            aw.Note,
                            aw.Invoiced,
                            aw.AppointmentID);
                            result.Add(appt);
                        }
                    }
                }
                return result;
            }
            catch
            {
                return new List<SC.Appointment>();
            }
        }

        /// <summary>
        /// Returns the peak number of bookings on the same resource running at once during the new
        /// appointment, counting the new one, so 1 means no overlap. A ConflictCount already above
        /// zero is returned as is. The filters remove entries from the caller's list itself,
        /// leaving only bookings of the same resource that overlap the new one, without the new
        /// appointment's own record.
        /// </summary>
        public static int GetConflicts(List<SC.Appointment> ExistingAppointments, SC.Appointment NewAppointment)
        {
            if (NewAppointment.ConflictCount > 0)
            {
                return NewAppointment.ConflictCount;
            }
            ExistingAppointments.RemoveAll(z => z.EndDate <= NewAppointment.StartDate);
            ExistingAppointments.RemoveAll(z => z.StartDate >= NewAppointment.EndDate);
            ExistingAppointments.RemoveAll(z => z.Resource.ID != NewAppointment.Resource.ID);
            ExistingAppointments.RemoveAll(z => z.ID == NewAppointment.ID);
            if (ExistingAppointments.Count() == 0)
            {
                return 1;
            }
            // Example: new 9:00-10:00, A 8:30-9:30, B 9:15-9:45. Candidate times are 9:00 (A
            // starts earlier) and 9:15; at 9:00 only A is running, giving 2, at 9:15 A and B are,
            // giving 3, so 3 is returned.
            var cnt = 1;
            // Checks the new appointment's start and every overlapping booking's start inside it,
            // since the number of concurrent bookings can only rise at one of those times.
            foreach (DateTime c in ExistingAppointments.Select(z => z.StartDate > NewAppointment.StartDate ? z.StartDate : NewAppointment.StartDate).ToList())
            {
                var result = AppointmentCountAtTime(c, ExistingAppointments);
                if ((result + 1) > cnt)
                {
                    cnt = result + 1;
                }
            }
            return cnt;
        }

        /// <summary>
        /// Counts bookings in progress at the given instant; GetConflicts adds one for the new
        /// appointment itself.
        /// </summary>
        public static int AppointmentCountAtTime(DateTime Check, List<SC.Appointment> Appointments)
        {
            // The end is exclusive, so a booking ending exactly at the time does not count, as
            // in Conflicts.
            return Appointments.Count(z => z.StartDate <= Check && z.EndDate > Check);
        }

        /// <summary>
        /// True when a starts inside b, a ends inside b, or b lies within a; together these cover
        /// every overlap. Touching ends do not count: a 9:00-10:00 and b 10:00-11:00 fail all three
        /// tests. With a 9:00-10:00 and b 9:30-11:00, a's end 10:00 falls inside b, so they
        /// conflict.
        /// </summary>
        public static bool Conflicts(SC.Appointment a, SC.Appointment b)
        {
            if ((a.StartDate >= b.StartDate && a.StartDate < b.EndDate) ||
                    (a.EndDate > b.StartDate && a.EndDate <= b.EndDate) ||
                    (b.StartDate >= a.StartDate && b.EndDate <= a.EndDate))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// True only when the whole appointment fits inside a single available slot of its own
        /// resource on its start day. With a slot 9:00-17:00, an appointment 16:30-17:30 returns
        /// false.
        /// </summary>
        public static bool WithinDutyHours(SC.Appointment a, StoreWrapper store)
        {
            // A one-day range, so only slots of the appointment's start date are considered.
            List<SC.AvailableTime> hours = GetAvailableTimes(a.StartDate.Date, a.StartDate.Date.AddDays(1), store);
            if (hours == null) return false;
            hours = hours.Where(d => d.ResourceID == a.Resource.ID).ToList();
            if (hours == null) return false;
            foreach (SC.AvailableTime aT in hours)
            {
                if (a.StartDate >= aT.StartTime && a.EndDate <= aT.EndTime)
                {
                    return true;
                }
            }
            return false;
        }
    }
}
