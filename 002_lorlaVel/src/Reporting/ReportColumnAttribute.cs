using System;

namespace lorlaVel.Reporting
{
    /// <summary>
    /// Places a property among a report's columns; Internal columns are not shown.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class ReportColumnAttribute : Attribute
    {
        public int Order { get; set; }
        public bool Internal { get; set; }
    }
}
