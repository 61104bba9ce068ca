// Crystal Reports stand-in: the shared types (CrystalDecisions.Shared) the code names: the database
// logon given to a report, and ExportOptions.
using System.Collections.Generic;

namespace CrystalDecisions.Shared
{
    public class ConnectionInfo
    {
        public string ServerName { get; set; } = "";
        public string DatabaseName { get; set; } = "";
        public bool IntegratedSecurity { get; set; }
        public string UserID { get; set; } = "";
        public string Password { get; set; } = "";
    }

    public class TableLogOnInfo
    {
        public ConnectionInfo ConnectionInfo { get; set; } = new ConnectionInfo();
    }

    public class TableLogOnInfos : List<TableLogOnInfo> { }

    public class ExportOptions { }
}
