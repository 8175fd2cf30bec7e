/*
 * Where a signup came from, as distinct powers of two from 1 to 16384. This lets several points be
 * OR-combined, and there is no zero member.
 */
using System;

namespace lorlaVel
{
    public enum SignupPoint
    {
        Other = 1,
        Console = 2,
        WebSite = 4,
        Kiosk = 8,
        Handheld = 16,
        POS = 32,
        Import = 64,
        Fax = 128,
        Event = 256,
        Email = 512,
        Tour = 1024,
        Restaurant = 2048,
        Phone = 4096,
        Mobile = 8192,
        SocialNetwork = 16384,
    }
}
