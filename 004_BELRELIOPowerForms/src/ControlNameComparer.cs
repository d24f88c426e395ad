namespace BELRELIO.PowerForms
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// Orders controls by Name, ignoring case.
    /// </summary>
    public class ControlNameComparer : IComparer<FormControl>
    {
        public int Compare(FormControl x, FormControl y)
        {
            return string.Compare(x.Name, y.Name, StringComparison.OrdinalIgnoreCase);
        }
    }
}
