/*
 * Represents a card expiry as a year and month by storing a Date pinned to the first of the month,
 * so equality, hashing and ordering ignore the day. Values can be built from year and month, from
 * a Date or a DateTime, or from strings through Parse, TryParse and the implicit string
 * conversion. Binary serialization stores them under the keys year and month. They convert back
 * implicitly to Date and DateTime and print as MMyy or MMyyyy.
 */
using System;
using System.Dynamic;
using System.IO;
using Newtonsoft.Json;

namespace lorlaVel.Entities
{
	public struct CreditCardExpiration
			: IComparable, IFormattable, System.Runtime.Serialization.ISerializable,
			  IComparable<CreditCardExpiration>, IEquatable<CreditCardExpiration>
	{
		#region Fields

		/// <summary>
		/// Every constructor resets this to day 1, so the 15th and the 31st of the same month give
		/// equal values.
		/// </summary>
		readonly Date _date;

		/// <summary>
		/// Sentinel built from DateTime.MinValue. NullOnUndefined turns a value equal to it into
		/// null.
		/// </summary>
		public static readonly CreditCardExpiration Undefined = new CreditCardExpiration(DateTime.MinValue);

		#endregion

		#region Properties

		public int Year
		{
			get { return _date.Year; }
		}

		public int Month
		{
			get { return _date.Month; }
		}

		#endregion

		#region Constructors

		/// <summary>
		/// Json.NET calls this constructor when deserializing and matches the year and month
		/// parameters to JSON members.
		/// </summary>
		[JsonConstructor]
		public CreditCardExpiration(int year, int month)
		{
			_date = new Date(year, month, 1);
		}

		/// <summary>
		/// ISerializable deserialization constructor. The keys it reads must match the ones
		/// GetObjectData writes.
		/// </summary>
		public CreditCardExpiration(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			if (info == null)
				throw new System.ArgumentException("info");
			_date = new Date(info.GetInt32("year"), info.GetInt32("month"), 1);
		}

		public CreditCardExpiration(Date date)
		{
			this._date = new Date(date.Year, date.Month, 1);
		}

		public CreditCardExpiration(DateTime date)
		{
			this._date = new Date(date.Year, date.Month, 1);
		}

		#endregion

		#region Conversion Operators

		public static implicit operator Date(CreditCardExpiration expiration)
		{
			return expiration._date;
		}

		public static implicit operator DateTime(CreditCardExpiration expiration)
		{
			return (DateTime)expiration._date;
		}

		public static explicit operator CreditCardExpiration(Date date)
		{
			return new CreditCardExpiration(date.Year, date.Month);
		}

		public static explicit operator CreditCardExpiration(DateTime date)
		{
			return new CreditCardExpiration(date.Year, date.Month);
		}

		/// <summary>
		/// Lets a string be assigned directly. A blank or whitespace string yields
		/// default(CreditCardExpiration), and a string that does not parse throws
		/// InvalidDataException instead of producing null.
		/// </summary>
		public static implicit operator CreditCardExpiration(string value)
		{
			if (string.IsNullOrWhiteSpace(value))
				return default(CreditCardExpiration);

			var parseResult = TryParse(value);

			if (!parseResult.HasValue)
				throw new InvalidDataException("CreditCardExpiration should be MM/yyyy as a string.");

			return parseResult.Value;
		}

		/// <summary>
		/// A Date or DateTime argument is first reduced to day 1 of its month, so any day in the
		/// same month compares as 0. Arguments of any other type throw ArgumentException.
		/// </summary>
		public int CompareTo(object obj)
		{
			if (obj is CreditCardExpiration)
				return CompareTo((CreditCardExpiration)obj);
			if (obj is Date)
				return _date.CompareTo(new Date(((Date)obj).Year, ((Date)obj).Month, 1));
			if (obj is DateTime)
				return _date.CompareTo(new Date(((DateTime)obj).Year, ((DateTime)obj).Month, 1));

			throw new ArgumentException("Cannot compare to object of type " + obj.GetType().FullName + ".");
		}

		public void GetObjectData(
			System.Runtime.Serialization.SerializationInfo info,
			System.Runtime.Serialization.StreamingContext context)
		{
			info.AddValue("year", _date.Year);
			info.AddValue("month", _date.Month);
		}

		#endregion

		#region Comparison Methods

		public int CompareTo(CreditCardExpiration other)
		{
			return this._date.CompareTo(other._date);
		}

		public bool Equals(CreditCardExpiration other)
		{
			return _date.Equals(other._date);
		}

		public static bool Equals(CreditCardExpiration x, CreditCardExpiration y)
		{
			return x._date.Equals(y._date);
		}

		#endregion

		#region Overrides & Operators

		public override bool Equals(object obj)
		{
			if (obj is CreditCardExpiration)
			{
				CreditCardExpiration expiration = (CreditCardExpiration)obj;
				return this.Equals(expiration);
			}
			else
			{
				return false;
			}
		}

		public static bool operator ==(
			CreditCardExpiration left,
			CreditCardExpiration right)
		{
			return left.Equals(right);
		}

		public static bool operator !=(
			CreditCardExpiration left,
			CreditCardExpiration right)
		{
			return !left.Equals(right);
		}

		public override int GetHashCode()
		{
			return this._date.GetHashCode();
		}

		public override string ToString()
		{
			return ToShortString();
		}

		public string ToShortString()
		{
			return this._date.ToString("MMyy");
		}

		public string ToLongString()
		{
			return this._date.ToString("MMyyyy");
		}

		public string ToString(
			string format,
			IFormatProvider formatProvider)
		{
			return this._date.ToString(format, formatProvider);
		}

		#endregion

		#region Parse/TryParse

		/// <summary>
		/// Follows the same rules as TryParse but throws ArgumentException where TryParse would
		/// return null.
		/// </summary>
		public static CreditCardExpiration Parse(
			string s)
		{
			var result = TryParse(s);

			if (!result.HasValue)
				throw new ArgumentException("Expiration string must be in format mmyy or mmyyyy. Separator ('/', '.', or '-') may be present between month and year.");

			return result.Value;
		}

		public static CreditCardExpiration? TryParse(
			string s,
			CreditCardExpiration? @default = default(CreditCardExpiration?))
		{
			bool hasSep = false;
			if (s.Length < 4 || s.Length > 7)
				return @default;

			if (s.Length % 2 == 1)
			{
				if (s[2] != '/' && s[2] != '-' && s[2] != '.')
					return @default;
				hasSep = true;
			}

			int month;
			// The month must be the first two characters, so a one-digit month fails. For example,
			// "1/2025" has an even length, takes "1/" as the month and returns @default.
			if (!Int32.TryParse(s.Substring(0, 2), out month))
				return @default;
			if (month < 1 || month > 12)
				return @default;

			int year;
			// The year starts after the month and any separator: "12/2025" reads 2025, and "1225"
			// reads 25.
			if (!Int32.TryParse(s.Substring(2 + (hasSep ? 1 : 0)), out year))
				return @default;
			// A year below 100 gets the current century added. With a current year of 2031,
			// 2031/100*100 is 2000, so 25 becomes 2025. "120025" is also widened, because only the
			// numeric value 25 is checked.
			if (year < 100)
				year += (DateTime.Today.Year / 100) * 100;

			return new CreditCardExpiration(year, month);
		}

		#endregion

		#region Date Methods

		public CreditCardExpiration AddMonths(int value)
		{
			// The result goes back through the Date constructor, so the day stays 1.
			return new CreditCardExpiration(_date.AddMonths(value));
		}

		public CreditCardExpiration AddYears(int value)
		{
			return new CreditCardExpiration(_date.AddYears(value));
		}

		/// <summary>
		/// Equality compares only year and month, so any value in the same month as Undefined also
		/// maps to null.
		/// </summary>
		public CreditCardExpiration? NullOnUndefined()
		{
			if (this != CreditCardExpiration.Undefined)
				return this;
			return null;
		}

		#endregion
	}
}
