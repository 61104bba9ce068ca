using System;

namespace FenvoTia.DashboardWidgets
{
    /// <summary>
    /// The dashboard widgets. The numbers are stored in EmployeeDashboards.DashboardList; the
    /// default layouts are 3;2;7;4 (administrators and report users) and 6.
    /// </summary>
    public enum WidgetTypes
    {
        LastItemsSold = 0,
        Messaging = 1,
        RecentTrades = 2,
        SalesReport = 3,
        ScheduleDisplay = 4,
        SpecialOrders = 5,
        Todo = 6,
        TopCustomers = 7,
        TopItemsSold = 8
    }
}
