/*
 * Declares a date-range report parameter on a class, repeatable per class; the full constructor
 * sets identity and order, fixes the type to a date-time range, and derives the default mode from
 * the chosen range kind.
 */
using System;

namespace lorlaVel.Reporting
{
    [AttributeUsage(AttributeTargets.Class, AllowMultiple = true)]
    public class DateRangeParameterAttribute : ReportParameterAttribute
    {
        public DateRangeParameterAttribute()
        {
        }

        public DateRangeParameterAttribute(string name, int order, string displayName,
            string startDateParameterName, string endDateParameterName, DateRangeType defaultValue)
        {
            this.Name = name;
            this.DisplayName = displayName;
            this.Order = order;
            this.ParameterType = ParameterType.DateTimeRange;
            
            // All maps to a null default, Custom to no default, and any other range kind to an
            // ordinary default.
            if (defaultValue == DateRangeType.All)
                this.Default = ParameterDefault.Null;
            else if (defaultValue == DateRangeType.Custom)
                this.Default = ParameterDefault.None;
            else
                this.Default = ParameterDefault.Default;

            // The default value records the range kind plus the names of the separate start and
            // end date parameters.
            this.DefaultValue = new ReportDateRange()
            {
                DateRangeType = defaultValue,
                StartDateParameterName = startDateParameterName,
                EndDateParameterName = endDateParameterName
            };

        }
    }
}
