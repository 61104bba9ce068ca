/*
 * Represents one department for display and editing. ToString shows its ID or its description, and
 * the string constructor loads an existing row. SaveOrUpdate inserts or edits a row, and
 * MergeDepartment folds one ID into another with raw SQL. Each instance holds its own entity
 * context in db, so a wrapper built with the parameterless constructor, as GetAllDepartments does,
 * can still save itself. Failures return false or leave fields unset rather than throw.
 */
using StoreClasses.Models;
using System;
using System.ComponentModel;
using System.Linq;

namespace StoreClasses
{
    public class DepartmentWrapper
    {

        public string DepartmentID;
        public string Description;
        public bool ShowDepartmentByDescription;

        public override string ToString()
        {
            if (ShowDepartmentByDescription == true)
            {
                return Description;
            }
            else
            {
                return DepartmentID;
            }
        }
        esc_v20Entities1 db = EntityUtility.getEntities();

        public DepartmentWrapper()
        {

        }

        public DepartmentWrapper(string deptid, bool ShowDepartmentByDescription = false)
        {
            try
            {
                // Fields are filled only when exactly one row matches, ignoring case. No match,
                // several matches or a null deptid leave every field at its default, the display
                // flag included.
                if (db.Departments.Count(z => z.Dept_ID.ToUpper() == deptid.ToUpper()) == 1)
                {
                    Department dept = db.Departments.First(z => z.Dept_ID.ToUpper() == deptid.ToUpper());
                    Description = dept.Description;
                    DepartmentID = dept.Dept_ID;
                    this.ShowDepartmentByDescription = ShowDepartmentByDescription;
                }
            }
            catch
            {

            }
        }

        public bool MergeDepartment(string OldID, string NewID)
        {
            try
            {
                // IDs that are equal ignoring case, or both null or empty, count as nothing to
                // merge and report success.
                if (string.Equals(OldID ?? "", NewID ?? "", StringComparison.OrdinalIgnoreCase))
                {
                    return true;
                }
                // Inventory and promotion rows move to NewID before the old department row is
                // deleted, so none is left pointing at the removed ID. The three commands are sent
                // one after another.
                db.Database.ExecuteSqlCommand("update inventory set dept_id = {0} where dept_id = {1}", NewID ?? "", OldID ?? "");
                db.Database.ExecuteSqlCommand("update PromotionDepts set dept_id = {0} where dept_id = {1}", NewID ?? "", OldID ?? "");
                db.Database.ExecuteSqlCommand("delete from departments where dept_id = {0}", OldID ?? "");
                
                return true;
            }
            catch
            {
                return false;
            }
        }

        public bool SaveOrUpdate()
        {
            try
            {
                // A missing ID creates a row with fixed defaults. An existing ID, matched ignoring
                // case and taking the first if several match, only has its Description replaced. A
                // null DepartmentID throws here and yields false.
                if (db.Departments.Count(z => z.Dept_ID.ToUpper() == this.DepartmentID.ToUpper()) == 0)
                {
                    Department pm = new Department();
                    pm.Active = true;
                    pm.Cost_MarkUp = 0;
                    pm.Dept_ID = this.DepartmentID;
                    pm.Description = this.Description;
                    pm.Dirty = false;
                    pm.Store_ID = "1001";
                    pm.Type = 0;
                    pm.TSDisplay = true;
                    db.Departments.Attach(pm);
                    db.Entry(pm).State = System.Data.Entity.EntityState.Added;
                }
                else
                {
                    Department pm = db.Departments.First(z => z.Dept_ID.ToUpper() == this.DepartmentID.ToUpper());
                    pm.Description = this.Description;
                    db.Departments.Attach(pm);
                    db.Entry(pm).State = System.Data.Entity.EntityState.Modified;
                }
                db.SaveChanges();
                return true;
            }
            catch
            {
                return false;
            }
        }

    }
}
