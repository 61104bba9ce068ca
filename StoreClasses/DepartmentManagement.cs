/*
 * Reads every department through the entity context and returns them as DepartmentWrapper objects
 * sorted for display. Any failure returns null rather than throwing, so callers must check the
 * result.
 */
using System.Linq;
using System.Collections.Generic;
using System.ComponentModel;
using System;

namespace StoreClasses
{

    public class DepartmentManagement
    {
        StoreClasses.Models.esc_v20Entities1 db = EntityUtility.getEntities();

        public DepartmentManagement()
        {
        }

        public List<DepartmentWrapper> GetAllDepartments(bool ShowDepartmentByDescription=false)
        {
            try
            {
                List<DepartmentWrapper> rtList = new List<DepartmentWrapper>();
                // Each wrapper gets the flag, so its ToString shows the field the list is sorted
                // by. The sort runs in memory as string order, so ID "20" comes before "3".
                rtList.AddRange(db.Departments.Select(z => new DepartmentWrapper { DepartmentID = z.Dept_ID, Description = z.Description, ShowDepartmentByDescription=ShowDepartmentByDescription }));
                if (ShowDepartmentByDescription == true)
                {
                    rtList = rtList.OrderBy(z => z.Description).ToList();
                }
                else
                {
                    rtList = rtList.OrderBy(z => z.DepartmentID).ToList();
                }
                    return rtList;
            }
            catch (Exception)
            {
                return null;
            }
        }

    }
}
