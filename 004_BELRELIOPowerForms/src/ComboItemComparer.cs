namespace BELRELIO.PowerForms
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// Orders combo items by Name, ignoring case.
    /// </summary>
    public class ComboItemComparer : IComparer<ComboItem>
    {
        public int Compare(ComboItem x, ComboItem y)
        {
            return string.Compare(x.Name, y.Name, StringComparison.OrdinalIgnoreCase);
        }
    }
}
