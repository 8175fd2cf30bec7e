namespace lorlaVel.Reporting
{
    /// <summary>
    /// A preset period and the names of the two parameters that receive its dates.
    /// </summary>
    public class ReportDateRange
    {
        public DateRangeType DateRangeType { get; set; }
        public string StartDateParameterName { get; set; }
        public string EndDateParameterName { get; set; }
    }
}
