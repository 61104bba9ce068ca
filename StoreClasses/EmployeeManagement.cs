using System.Collections.Generic;
using System.Linq;

namespace StoreClasses
{
    public class EmployeeManagement
    {
        /// <summary>
        /// Every employee, each loaded through EmployeeWrapper, in order of ID.
        /// </summary>
        public List<EmployeeWrapper> GetAllEmployees()
        {
            var db = EntityUtility.getEntities();
            return db.Employees.OrderBy(z => z.Cashier_ID).Select(z => z.Cashier_ID).ToList().Select(z => new EmployeeWrapper(z)).ToList();
        }
    }
}
