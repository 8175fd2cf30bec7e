/*
 * Sales channels as distinct powers of two from 1 to 1024, so they can be OR-combined; no member
 * is zero.
 */
namespace lorlaVel
{
    public enum SalesChannelType
    {
        WebStore = 1,
        Kiosk = 2,
        Club = 4,
        Phone = 8,
        POS = 16,
        Event = 32,
        Other = 64,
        OutsideSales = 128,
        Mobile = 256,
        SocialNetwork = 512,
        Wholesale = 1024
    }
}
