/*
 * One message line of a report, flagged when it is an error.
 */
namespace lorlaVel.Connectors
{
    public class ReportLine
    {
        public string Message { get; set; }
        public bool IsError { get; set; }
    }
}
