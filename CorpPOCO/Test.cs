/*
 * Holds two string columns, Col1 and Col2, with no other behavior.
 */
using POCO;

namespace CorpPOCO
{
    public class Test : StateTracker
    {
    
        #region Properties
    
		public string Col1 { get; set; }
		public string Col2 { get; set; }

		#endregion
	}
}
