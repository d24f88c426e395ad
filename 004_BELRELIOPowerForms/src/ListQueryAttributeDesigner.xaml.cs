using System;
using System.Windows.Controls;

namespace BELRELIO.PowerForms
{
    /// <summary>
    /// Picks the fields (attributes) a list query returns, as a ';'-separated list of field
    /// names chosen from the list's fields.
    /// </summary>
    public partial class ListQueryAttributeDesigner : UserControl
    {
        public string AttributesString = "";

        public event EventHandler OKClicked;

        public event EventHandler CancelClicked;

        public ListQueryAttributeDesigner()
        {
            InitializeComponent();
            FieldList.OKClicked += (s, e) =>
            {
                AttributesString = FieldList.DelimitedString;
                if (OKClicked != null)
                    OKClicked(this, null);
            };
            FieldList.CancelClicked += (s, e) =>
            {
                if (CancelClicked != null)
                    CancelClicked(this, null);
            };
        }

        public void Init(string attributes, string[] fields)
        {
            AttributesString = attributes ?? "";
            FieldList.Init(attributes, fields);
        }
    }
}
