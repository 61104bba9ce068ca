/*
 * Holds a Name and Value pair, with no links to other entities.
 */
using POCO;
namespace CorpPOCO
{
    public class Default : StateTracker
    {
        #region Primitive Properties

        public string Name { get; set; }

        public string Value { get; set; }

        #endregion
    }
}
