using System;
using System.Collections.Generic;

namespace lorlaVel.Connectors
{
    /// <summary>
    /// One entry for the logging service.
    /// </summary>
    public class LogEvent
    {
        public DateTime Timestamp { get; set; }
        public LogEventType EventType { get; set; }
        public LogMessageFormat MessageFormat { get; set; }
        public string Message { get; set; }
        public string ContextExternalId { get; set; }
    }

    /// <summary>
    /// A log entry that carries a report in titled sections.
    /// </summary>
    public class ReportLogEvent : LogEvent
    {
        public IList<ReportSection> Sections { get; set; } = new List<ReportSection>();
    }
}
