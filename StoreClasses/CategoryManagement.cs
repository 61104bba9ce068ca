using System;
using System.Collections.Generic;
using System.Linq;

namespace StoreClasses
{
    /// <summary>
    /// Holds one category (a Categories row), shown in combo boxes and check lists.
    /// </summary>
    public class CategoryWrapper
    {
        public string CategoryID;
        public string Description;
        public bool ShowCategoryByDescription;

        /// <summary>
        /// Returns Description or CategoryID, as set by ShowCategoryByDescription.
        /// </summary>
        public override string ToString()
        {
            if (ShowCategoryByDescription == true)
            {
                return Description;
            }
            else
            {
                return CategoryID;
            }
        }
    }

    public class CategoryManagement
    {
        StoreClasses.Models.esc_v20Entities1 db = EntityUtility.getEntities();

        /// <summary>
        /// Loads every category, sorted by Description or by ID depending on the flag. Returns null
        /// on any error.
        /// </summary>
        public List<CategoryWrapper> GetAllCategorys(bool ShowCategoryByDescription = false)
        {
            try
            {
                List<CategoryWrapper> rtList = db.Categories.Select(z => new CategoryWrapper { CategoryID = z.Cat_ID, Description = z.Description, ShowCategoryByDescription = ShowCategoryByDescription }).ToList();
                if (ShowCategoryByDescription == true)
                {
                    return rtList.OrderBy(z => z.Description).ToList();
                }
                return rtList.OrderBy(z => z.CategoryID).ToList();
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
