/*
 * Pairs a station id with a message string, with no links to other types.
 */
namespace StoreClasses.Models
{
    public partial class StationManagement
    {
        public string StationID { get; set; }
        public string Message { get; set; }
    }
}
