/*
 * Carries two plain properties, itemid and ident, with no links to other entities.
 */
using POCO;
namespace CorpPOCO
{
    		public class brechanx : StateTracker
		{
            #region Primitive Properties

            public string itemid { get; set; }

            public int ident { get; set; }

            #endregion

        }
}
