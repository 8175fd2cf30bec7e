using System;
using Newtonsoft.Json;

namespace lorlaVel.Entities
{
	/// <summary>
	/// A calendar date without a time of day; travels in JSON as an ISO date-time through
	/// DateAsDateTimeConverter.
	/// </summary>
	[JsonConverter(typeof(DateAsDateTimeConverter))]
	public struct Date : IComparable<Date>, IEquatable<Date>
	{
		readonly DateTime _value;

		public Date(int year, int month, int day)
		{
			_value = new DateTime(year, month, day);
		}

		public int Year => _value.Year;
		public int Month => _value.Month;
		public int Day => _value.Day;

		public Date AddMonths(int months) => (Date)_value.AddMonths(months);
		public Date AddYears(int years) => (Date)_value.AddYears(years);

		public int CompareTo(Date other) => _value.CompareTo(other._value);
		public bool Equals(Date other) => _value == other._value;
		public override bool Equals(object obj) => obj is Date other && Equals(other);
		public override int GetHashCode() => _value.GetHashCode();

		public string ToString(string format) => _value.ToString(format);
		public string ToString(string format, IFormatProvider formatProvider) => _value.ToString(format, formatProvider);
		public override string ToString() => _value.ToString("yyyy-MM-dd");

		/// <summary>
		/// The time of day is dropped.
		/// </summary>
		public static explicit operator Date(DateTime value) => new Date(value.Year, value.Month, value.Day);
		public static implicit operator DateTime(Date value) => value._value;
	}
}
