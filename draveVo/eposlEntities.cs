namespace draveVo {
    using System;
    using System.Data.Entity;

    /// <summary>
    /// The licence database context: the database-first model eposlModel (embedded csdl/ssdl/msl)
    /// over the vellalorEntities shell, which refuses code-first.
    /// </summary>
    [DbConfigurationType(typeof(POCO.EPOSEntityConfig))]
    public class eposlEntities : vellalorEntities {

        public eposlEntities(string connectionstring) : base(connectionstring)
        {
        }

        public virtual DbSet<ESCL> ESCLs { get; set; }
        public virtual DbSet<ESCSetting> ESCSettings { get; set; }
        public virtual DbSet<ESCMessage> ESCMessages { get; set; }
    }

    /// <summary>A licence record: customer, product, serial number and expiration (yyyy-MM-dd).</summary>
    public class ESCL {
        public string CID { get; set; }
        public string P { get; set; }
        public string SN { get; set; }
        public string ES { get; set; }
    }

    public class ESCSetting {
        public string Name { get; set; }
        public string Value { get; set; }
    }

    public class ESCMessage {
        public string SN { get; set; }
        public int MessageID { get; set; }
        public string MessageText { get; set; }
        public DateTime DateReceived { get; set; }
        public Nullable<DateTime> DateCleared { get; set; }
    }
}
