namespace draveVo {
    using System.Data.Entity;
    using System.Data.Entity.Infrastructure;

    public class vellalorEntities : DbContext {

        /// <summary>
        /// Resolves the connection string named vellalorEntities from application configuration.
        /// </summary>
        public vellalorEntities() : base("name=vellalorEntities") {
        }

        protected override void OnModelCreating(DbModelBuilder modelBuilder) {
            // Throwing here stops Code First from building a model, so the context works only with
            // a model supplied by its connection metadata.
            throw new UnintentionalCodeFirstException();
        }
        
        public vellalorEntities(string connectionstring) : base(connectionstring)
        {
        }

    }


}
