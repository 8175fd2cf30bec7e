/*
 * Bit flags for an order's compliance state; values combine, so 3 sets both flags.
 */
using System;

namespace LorlaVel.POSConnector.RMS
{
    [Flags]
    public enum OrderComplianceFlags
    {
        None = 0,
        CompliancePassed = 1,
        ComplianceCommit = 2,
    }
}
