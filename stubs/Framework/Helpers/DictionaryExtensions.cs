// Stand-in for the maker's utility extensions (LorlaVel.VSFramework.Base.Utilities), which the
// repository does not hold: a dictionary look-up that gives a fallback for a missing key.
using System.Collections.Generic;

namespace LorlaVel.VSFramework.Base.Utilities
{
    public static class DictionaryExtensions
    {
        public static TValue TryGetValue<TKey, TValue>(this IDictionary<TKey, TValue> dictionary, TKey key, TValue defaultValue = default(TValue))
        {
            TValue value;
            return dictionary != null && key != null && dictionary.TryGetValue(key, out value) ? value : defaultValue;
        }
    }
}
