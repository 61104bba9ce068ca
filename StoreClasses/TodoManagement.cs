using System.Collections.Generic;
using System.Linq;
using StoreClasses.Models;

namespace StoreClasses
{
    public class TodoManagement
    {
        esc_v20Entities1 db = EntityUtility.getEntities();

        /// <param name="DatabaseServer">Server name (not used; the context uses EntityUtility.Server)</param>
        public TodoManagement(string DatabaseServer)
        {
        }

        /// <summary>
        /// The employee's open (not done) to-do entries.
        /// </summary>
        public List<ToDo> GetAllTodosForEmployee(string EmployeeID)
        {
            return db.ToDoes.Where(z => z.EmployeeID == EmployeeID && !z.Done).ToList();
        }
    }
}
