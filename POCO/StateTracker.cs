/*
 * Carries a per-object state flag through data-contract serialization, preserving shared object
 * references across the graph.
 */
using System.Runtime.Serialization;

namespace POCO
{
	[DataContract(IsReference = true)]
	public class StateTracker
	{
		[DataMember]
		public state state { get; set; }
	}

	public enum state
	{
		Unchanged = 0,
		Added = 1,
		Modified = 2,
		Deleted = 3,
	}
}
