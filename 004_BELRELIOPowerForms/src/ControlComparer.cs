namespace BELRELIO.PowerForms
{
    using System.Collections.Generic;

    /// <summary>
    /// Orders controls by position: tab, then row, then column.
    /// </summary>
    public class ControlComparer : IComparer<FormControl>
    {
        public int Compare(FormControl x, FormControl y)
        {
            if (x.Tab != y.Tab)
                return x.Tab.CompareTo(y.Tab);

            if (x.GridRow != y.GridRow)
                return x.GridRow.CompareTo(y.GridRow);

            return x.GridColumn.CompareTo(y.GridColumn);
        }
    }
}
