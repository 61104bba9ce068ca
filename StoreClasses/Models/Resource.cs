/*
 * A resource identified only by its name.
 */
namespace StoreClasses.Models
{
	public class Resource
	{
		public string Name { get; set; }
	}
}
