using StoreClasses.Models;

namespace StoreClasses
{
    /// <summary>
    /// Makes the store database context. The program sets Server at start, before any wrapper or
    /// manager is created, because they build their contexts in field initializers.
    /// </summary>
    public static class EntityUtility
    {
        /// <summary>
        /// The SQL Server that holds esc_v20, e.g. "(local)\FENVOTIA".
        /// </summary>
        public static string Server { get; set; }

        /// <summary>
        /// A new context over esc_v20 on Server with Windows sign-in, using the embedded
        /// esc_v20Model mapping.
        /// </summary>
        public static esc_v20Entities1 getEntities()
        {
            return new esc_v20Entities1("metadata=res://*/esc_v20Model.csdl|res://*/esc_v20Model.ssdl|res://*/esc_v20Model.msl;provider=System.Data.SqlClient;provider connection string=\"Data Source=" + Server + ";Initial Catalog=esc_v20;Integrated Security=True;MultipleActiveResultSets=True\";");
        }
    }
}
