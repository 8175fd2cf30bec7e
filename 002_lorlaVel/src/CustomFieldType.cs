/*
 * Data types a custom field can hold, from scalars to single- and multi-select lists.
 */
using System.Collections.Generic;
using Newtonsoft.Json;

namespace lorlaVel
{
    public enum CustomFieldType
    {
        Unknown = 0,
        Int = 1,
        String = 2,
        Decimal = 3,
        Money = 4,
        Date = 5,
        Time = 6,
        DateTime = 7,
        Bool = 8,
        Byte = 9,
        Blob = 10,

        /// <summary>
        /// No values are defined from 11 to 14; the list kinds start at 15.
        /// </summary>
        List = 15,
        ValidatedList = 16,
        MultiSelectValidatedList = 17,
    }
}
