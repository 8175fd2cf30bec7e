/*
 * Abstract base for attributes that describe a report parameter: its name, caption, position,
 * type, and a default given either as a ParameterDefault or a value.
 */
using System;

namespace lorlaVel.Reporting
{
    /// <summary>
    /// Declares one parameter a report takes.
    /// </summary>
    public abstract class ReportParameterAttribute : Attribute
    {
        public string Name { get; set; }
        public string DisplayName { get; set; }
        public int Order { get; set; }
        public ParameterType ParameterType { get; set; }
        public ParameterDefault Default { get; set; }
        public object DefaultValue { get; set; }
    }
}
