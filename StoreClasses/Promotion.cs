/*
 * Lists the IDs of active promotions whose Type is "D" in any letter case, read through a new
 * entity context.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace StoreClasses
{
    public static class Promotion
    {
        public static List<int> GetDiscountCardPromotions()
        {
            return EntityUtility.getEntities().Promotions.Where(z => z.Active == true && z.Type.ToUpper() == "D").
                Select(z => z.Promotion_ID).ToList();
        }
    }
}
