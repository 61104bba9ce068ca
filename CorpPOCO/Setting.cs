/*
 * Holds a Name and a string Value, both freely settable.
 */
using POCO;

namespace CorpPOCO
{
    public class Setting : StateTracker
    {
    
        #region Properties
    
		public string Name { get; set; }
		public string Value { get; set; }

		#endregion
	}
}
