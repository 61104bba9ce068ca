// Crystal Reports stand-in: the report engine types (CrystalDecisions.CrystalReports.Engine) that
// garlerex and VBForms use. A report is the .rpt file it was loaded from; a missing file or embedded report
// loads as a blank placeholder with the five sections of a new report.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDocument : Component
    {
        public string FileName { get; set; } = "";
        internal bool IsPlaceholder { get; private set; }
        public string RecordSelectionFormula { get; set; } = "";
        /// <summary>
        /// These five sections are fixed, whatever the loaded file holds.
        /// </summary>
        public ReportDefinition ReportDefinition { get; } = new ReportDefinition();
        internal bool IsLoaded { get; private set; }

        /// <summary>
        /// A missing file is not an error here and loads as a placeholder, where the real Load
        /// throws.
        /// </summary>
        public virtual void Load(string filename)
        {
            FileName = filename;
            IsPlaceholder = !File.Exists(filename);
            IsLoaded = true;
        }

        /// <summary>
        /// No data is read; it only checks that Load was called.
        /// </summary>
        public virtual void Refresh()
        {
            if (!IsLoaded) throw new InvalidOperationException("Load report failed.");
        }

        protected void LoadPlaceholder(string name, bool found)
        {
            FileName = name;
            IsPlaceholder = !found;
            IsLoaded = true;
        }
    }

    // A report compiled into an assembly as an embedded resource (the typed report classes).
    public class ReportClass : ReportDocument
    {
        public virtual string ResourceName { get; set; }
        public virtual bool NewGenerator { get; set; }
        public virtual string FullResourceName { get; set; }

        public void Load()
        {
            bool found = false;
            foreach (var asm in AppDomain.CurrentDomain.GetAssemblies())
            {
                if (asm.IsDynamic) continue;
                try { found |= Array.IndexOf(asm.GetManifestResourceNames(), FullResourceName) >= 0; }
                catch (NotSupportedException) { }
            }
            LoadPlaceholder(FullResourceName, found);
        }
    }

    public class ReportDefinition
    {
        public Sections Sections { get; } = new Sections("ReportHeaderSection1", "PageHeaderSection1", "DetailSection1", "ReportFooterSection1", "PageFooterSection1");
    }

    public class Sections
    {
        readonly List<Section> list = new List<Section>();
        internal Sections(params string[] names) { foreach (var n in names) list.Add(new Section(n)); }
        public Section this[int index] => list[index];
        public int Count => list.Count;
    }

    public class Section
    {
        internal Section(string name) { Name = name; }
        public string Name { get; }
    }
}

namespace CrystalDecisions.ReportSource
{
    using CrystalDecisions.CrystalReports.Engine;

    public class RequestContext { }

    public static class CachedReportConstants
    {
        public static readonly TimeSpan DEFAULT_TIMEOUT = TimeSpan.FromHours(6);
    }

    public interface ICachedReport
    {
        bool IsCacheable { get; set; }
        bool ShareDBLogonInfo { get; set; }
        TimeSpan CacheTimeOut { get; set; }
        ReportDocument CreateReport();
        string GetCustomizedCacheKey(RequestContext request);
    }
}
