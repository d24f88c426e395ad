namespace BELRELIO.PowerForms
{
    using System.Collections;
    using System.Collections.Generic;
    using System.Data;
    using BELRELIO.PowerForms.Core;

    public static class DataSourceCreator
    {
        /// <summary>
        /// Turns list items into rows a DataGrid can bind to: one text column for every value name
        /// found in any item, so each column binds by that name. A name missing in an item gives
        /// an empty cell.
        /// </summary>
        public static IEnumerable ToDataSource(List<GenericListItem> items)
        {
            DataTable table = new DataTable();

            foreach (GenericListItem item in items)
            {
                foreach (var value in item.Values)
                {
                    if (!table.Columns.Contains(value.Name))
                        table.Columns.Add(value.Name, typeof(string));
                }
            }

            foreach (GenericListItem item in items)
            {
                DataRow row = table.NewRow();
                foreach (var value in item.Values)
                    row[value.Name] = value.Value;

                table.Rows.Add(row);
            }

            return table.DefaultView;
        }
    }
}
