/*
 * Maps the two source-point Guids to SourcePointType and back. Both lookups throw
 * lorlaVelException for unmapped input, so the constants, enum members and switch cases must
 * change together.
 */
using System;

namespace lorlaVel.Entities
{
	public class SourcePoint
	{
		public static readonly Guid OnCalculateUid = new Guid("96559E95-D86A-4F45-966C-708A4C1A5B33");
		public static readonly Guid OnApproveUid = new Guid("2C4A4281-B149-4AC8-AD14-E7900FD07AD3");

		public enum SourcePointType
		{
			OnCalculate,
			OnApprove
		}

		/// <summary>
		/// Any other Guid throws lorlaVelException.
		/// </summary>
		public static SourcePointType SourcePointTypeFromUid(Guid uid)
		{
			if (uid == OnCalculateUid)
			{
				return SourcePointType.OnCalculate;
			}
			if (uid == OnApproveUid)
			{
				return SourcePointType.OnApprove;
			}

			throw new lorlaVelException($"Unable to convert SourcePointUid: {uid}");
		}

		/// <summary>
		/// The default case throws for cast values outside the two members, such as
		/// (SourcePointType)2.
		/// </summary>
		public static Guid SourcePointUidFromType(SourcePointType type)
		{
			switch (type)
			{
				case SourcePointType.OnCalculate:
					return OnCalculateUid;
				case SourcePointType.OnApprove:
					return OnApproveUid;
				default:
					throw new lorlaVelException($"Unable to convert SourcePoint Type: {type}");
			}
		}
	}
}
