/*
 * Sort direction for a column, with None meaning no sorting.
 */
using Newtonsoft.Json;

namespace lorlaVel
{
    public enum ColumnSortOrder
    {
        None = 0,
        Descending = 1,
        Ascending = 2
    }

}
