/*
 * Search input choices from single words to CompleteLine; None is zero.
 */
namespace LorlaVel.POSConnector.Core
{
    public enum SearchInputValue
    {
        None = 0,
        AnyWord = 1,
        FirstWord = 2,
        SecondWord = 3,
        ThirdWord = 4,
        CompleteLine = 5
    }
}
