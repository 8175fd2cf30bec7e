/*
 * Titled group of report lines; Lines starts as an empty list.
 */
using System.Collections.Generic;

namespace lorlaVel.Connectors
{
    public class ReportSection
    {
        public string Title { get; set; }      
        public IList<ReportLine> Lines { get; set; }

        public ReportSection()
        {
            Lines = new List<ReportLine>();
        }
    }
}
