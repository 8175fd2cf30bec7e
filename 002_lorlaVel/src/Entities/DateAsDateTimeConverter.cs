/*
 * Json.NET converter that reuses IsoDateTimeConverter's ISO text handling for Date and Date?. It
 * casts values to DateTime before writing and casts the DateTime it reads back to Date. CanConvert
 * limits it to these two types.
 */
using System;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;

namespace lorlaVel.Entities
{
	public class DateAsDateTimeConverter : IsoDateTimeConverter
	{
		/// <summary>
		/// The branch is chosen by the value's runtime type. A value that is neither Date nor
		/// Nullable&lt;Date&gt; throws NotSupportedException.
		/// </summary>
		public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
		{
			var type = value.GetType();

			if (IsNullableDate(type))
			{
				base.WriteJson(writer, (DateTime?)(Date?)value, serializer);
				return;
			}

			if (IsDateType(type))
			{
				base.WriteJson(writer, (DateTime)(Date)value, serializer);
				return;
			}

			throw new NotSupportedException("Only supports conversion of Date and Date? types.");
		}

		public override object ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
		{
			// The base converter parses the token first. Its DateTime result is then cast back to
			// Date or Date?, and any other target type throws.
			var result = base.ReadJson(reader, objectType, existingValue, serializer);

			if (IsNullableType(objectType) && Nullable.GetUnderlyingType(objectType) == typeof(Date))
			{
				return (Date?)((DateTime?)result);
			}

			if (objectType == typeof(Date))
			{
				return (Date)((DateTime)result);
			}

			throw new NotSupportedException("DateConverter only supports Date and Date? types.");
		}

		private bool IsNullableDate(Type type)
		{
			return IsNullableType(type) && IsDateType(Nullable.GetUnderlyingType(type));
		}

		private bool IsNullableType(Type type)
		{
			return type.IsGenericType && type.GetGenericTypeDefinition() == typeof(System.Nullable<>);
		}

		private bool IsDateType(Type type)
		{
			return type == typeof(Date);
		}

		public override bool CanConvert(Type objectType)
		{
			return objectType == typeof(Date)
				|| objectType == typeof(Date?);
		}
	}
}
