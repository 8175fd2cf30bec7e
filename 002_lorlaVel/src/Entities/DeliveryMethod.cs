/*
 * Maps a fixed set of delivery-method Guids to DeliveryMethodType and back through two static
 * lookups, each throwing lorlaVelException when no mapping exists. Constants and enum members pair
 * one to one, so adding a method needs a new constant, an enum member and a branch in each lookup.
 */
using System;

namespace lorlaVel.Entities
{
	public class DeliveryMethod
	{
		public static readonly Guid SnippetDeliveryMethodUid = new Guid("ECE5FBBC-5D7B-4303-A082-B3834E07995F");
		public static readonly Guid DashboardDeliveryMethodUid = new Guid("8BBB2A46-4C47-4304-9893-E9A255496173");
		public static readonly Guid EmailDeliveryMethodUid = new Guid("1B5F4044-42D7-47C3-B1AD-E2A3682ACAB5");
		public static readonly Guid TextDeliveryMethodUid = new Guid("B93A8EF2-3B14-4DF4-B123-1EE3D14BDB15");
		public static readonly Guid MMSDeliveryMethodUid = new Guid("2FF881E3-E91C-4A5C-BE4D-FAE085D4C4E5");

		/// <summary>
		/// The numeric values 0 to 4 follow declaration order and have no link to the Guids.
		/// </summary>
		public enum DeliveryMethodType
		{
			Snippet,
			Dashboard,
			Email,
			Text,
			MMS
		}

		/// <summary>
		/// Throws lorlaVelException for any Guid not listed above, including Guid.Empty.
		/// </summary>
		public static DeliveryMethodType DeliveryMethodTypeFromUid(Guid uid)
		{
			if (uid == SnippetDeliveryMethodUid)
			{
				return DeliveryMethodType.Snippet;
			}
			if (uid == DashboardDeliveryMethodUid)
			{
				return DeliveryMethodType.Dashboard;
			}
			if (uid == EmailDeliveryMethodUid)
			{
				return DeliveryMethodType.Email;
			}
			if (uid == TextDeliveryMethodUid)
			{
				return DeliveryMethodType.Text;
			}
			if (uid == MMSDeliveryMethodUid)
			{
				return DeliveryMethodType.MMS;
			}
			throw new lorlaVelException($"Unable to convert DeliveryMethod Uid: {uid}");
		}

		/// <summary>
		/// The default branch catches values outside the declared members, such as
		/// (DeliveryMethodType)7 produced by an int cast.
		/// </summary>
		public static Guid DeliveryMethodUidFromType(DeliveryMethodType type)
		{
			switch (type)
			{
				case DeliveryMethodType.Snippet:
					return SnippetDeliveryMethodUid;
				case DeliveryMethodType.Dashboard:
					return DashboardDeliveryMethodUid;
				case DeliveryMethodType.Email:
					return EmailDeliveryMethodUid;
				case DeliveryMethodType.Text:
					return TextDeliveryMethodUid;
				case DeliveryMethodType.MMS:
					return MMSDeliveryMethodUid;
				default:
					throw new lorlaVelException($"Unable to convert DeliveryMethod Type: {type}");
			}
		}
	}
}
