/*
 * The criteria string is parsed by a FormControl used only as a converter, and its SearchSpec rows
 * are bound to grd_Criteria for editing. On OK the rows go through a second FormControl to be
 * written back as text. The text format therefore lives in FormControl alone, and the designer
 * reads and writes exactly what the control does.
 */
using System;
using System.Collections;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using BELRELIO.PowerForms.Core;

namespace BELRELIO.PowerForms
{
    /// <summary>
    /// Edits query criteria, one row per condition, in the text form FormControl reads and
    /// writes: "field;value;operator;type;clause;ignoreblank;(;)" joined with "|".
    /// </summary>
    public partial class ListQueryCriteriaDesigner : UserControl
    {
        // The operators the server turns into CAML.
        static readonly string[] Operators = { "Equals", "NotEquals", "Greater", "GreaterOrEqual", "Less", "LessOrEqual",
            "IsNull", "IsNotNull", "BeginsWith", "Contains", "In", "DateRangesOverlap" };
        /// <summary>
        /// Data types and join clauses offered in the grid's drop-down columns.
        /// </summary>
        static readonly string[] Types = { "Text", "Lookup", "Number", "Integer", "Counter", "DateTime", "Boolean", "User", "Choice" };
        static readonly string[] Clauses = { "AND", "OR" };

        private ObservableCollection<SearchSpec> Criteria = new ObservableCollection<SearchSpec>();
        /// <summary>
        /// Keeps the text passed to Init until OK replaces it; Cancel leaves it unchanged.
        /// </summary>
        public string CriteriaString = "";

        public event EventHandler OKClicked;

        public event EventHandler CancelClicked;

        public ListQueryCriteriaDesigner()
        {
            InitializeComponent();
            col_Operator.ItemsSource = Operators;
            col_Type.ItemsSource = Types;
            col_Clause.ItemsSource = Clauses;
        }

        /// <summary>
        /// fields are the names offered for the field column.
        /// </summary>
        public void Init(string criteria, IEnumerable fields)
        {
            CriteriaString = criteria ?? "";
            // Each field is offered by its ToString text. fields must not be null, or Cast throws.
            col_FieldName.ItemsSource = fields.Cast<object>().Select(a => a.ToString()).ToArray();

            FormControl parser = new FormControl();
            parser.SetLookupCriteriaFromString(criteria);
            // The parsed SearchSpec objects themselves go into Criteria, so grid edits change them
            // directly.
            foreach (SearchSpec spec in parser.Lookup_Criteria)
                Criteria.Add(spec);

            grd_Criteria.ItemsSource = Criteria;
        }

        private void bt_New_Click(object sender, RoutedEventArgs e)
        {
            // A new row compares as text with Equals and joins with AND, with empty field and
            // value.
            SearchSpec spec = new SearchSpec() { FieldName = "", FieldValue = "", Operator = "Equals", Type = "Text", Clause = "AND" };
            Criteria.Add(spec);
            grd_Criteria.SelectedItem = spec;
        }

        private void bt_Delete_Click(object sender, RoutedEventArgs e)
        {
            SearchSpec spec = grd_Criteria.SelectedItem as SearchSpec;
            if (spec != null)
                Criteria.Remove(spec);
        }

        private void bt_OK_Click(object sender, RoutedEventArgs e)
        {
            // Commits a cell still being edited, so its value is in Criteria before writing;
            // without this the last edit could be lost.
            grd_Criteria.CommitEdit(DataGridEditingUnit.Row, true);

            FormControl writer = new FormControl();
            // Rows are written in grid order.
            writer.Lookup_Criteria = Criteria.ToArray();
            CriteriaString = writer.LookupCriteriaAsString();

            if (OKClicked != null)
                OKClicked(this, null);
        }

        private void bt_Cancel_Click(object sender, RoutedEventArgs e)
        {
            if (CancelClicked != null)
                CancelClicked(this, null);
        }
    }
}
