/*
 * Stores one store setting as a Parameter and Value pair. Because Value is a string, callers must
 * parse it.
 */
namespace StoreClasses.Models
{
    public partial class Setup_Expanded
    {
        public string Store_ID { get; set; }
        public string Parameter { get; set; }
        public string Value { get; set; }
    
        public virtual Setup Setup { get; set; }
    }
}
