/*
 * Translates the serializable state enum into the matching Entity Framework EntityState value.
 */
using System.Data.Entity;



namespace POCO
{
	public static class StateHolper
	{
		public static EntityState GetEntityState(state state)
		{
			switch (state)
			{
				case state.Added:
					return EntityState.Added;
				case state.Modified:
					return EntityState.Modified;
				case state.Deleted:
					return EntityState.Deleted;
				case state.Unchanged:
				// Undefined numeric values, such as (state)7, also yield Unchanged.
				default:
					return EntityState.Unchanged;
			}
		}
	}
}
