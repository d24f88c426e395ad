using System.Collections.Generic;

namespace BELRELIO.PowerForms.Core
{
    /// <summary>
    /// Properties of a list or content type as name/value pairs.
    /// </summary>
    public class ListPropertyCollection : List<FieldValue>
    {
    }
}
