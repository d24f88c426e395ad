/*
 * Describes one grid-laid-out section of a form: header, key, placeholder, column count and
 * widths, border and collapse styling, and the FormControl objects placed in it. The grid queries
 * scan Controls in list order, skip hidden controls, and use each control's GridRow, GridColumn
 * and span values. Serialize writes the settings as attributes of an empty <Section> element, and
 * Deserialize reads them back from an XElement. The parent tab is written as its ID and read into
 * TabID only, so the link to a FormTab object has to be restored separately. ChangeParent keeps
 * the tab's Sections list and each control's ParentTab in step.
 */
using System;
using System.Web.UI;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using System.Xml.Serialization;
using System.Collections.Generic;

namespace BELRELIO.PowerWebForms
{
    public class FormSection
    {
        private string _Header;
        private string _ID;

        public string Header
        {
            get { return _Header; }
            set { _Header = value; }
        }
        public string ID
        {
            get
            {
                // Creates an uppercase GUID the first time the ID is read while empty, so a later
                // Serialize or any other read returns that same ID.
                if (string.IsNullOrEmpty(_ID))
                {
                    _ID = Guid.NewGuid().ToString().ToUpper(Utils.CI_US);
                }
                return _ID;
            }
            set { _ID = value; }
        }

        public string Placeholder
        {
            get;
            set;
        }

        private string _Key;
        public string Key
        {
            get { return _Key; }
            set { _Key = value; }
        }

        private string _ParentTabSection;
        public string ParentTabSection
        {
            get { return _ParentTabSection; }
            set { _ParentTabSection = value; }
        }

        /// <summary>
        /// Defaults to 2. The setter raises anything below 1 to 1, so a parsed 0 becomes 1.
        /// </summary>
        private int _Columns = 2;
        public int Columns
        {
            get { return _Columns; }
            set 
            {
                if (value < 1)
                    value = 1;                    
                _Columns = value;
            }
        }

        private int _CornerRadius;
        public int CornerRadius
        {
            get
            {
                return _CornerRadius;
            }
            set
            {
                // Negative radii are clamped to 0.
                if (value < 0)
                    value = 0;
                _CornerRadius = value;
            }
        }

        /// <summary>
        /// Defaults to 1, and the setter clamps negative widths to 0.
        /// </summary>
        private int _BorderWidth = 1;
        public int BorderWidth
        {
            get
            {
                return _BorderWidth;
            }
            set
            {
                if (value < 0)
                    value = 0;
                _BorderWidth = value;
            }
        }

        /// <summary>
        /// A semicolon-separated list of widths that GetWidth indexes by column.
        /// </summary>
        private string _ColumnWidths;
        public string ColumnWidths
        {
            get { return _ColumnWidths; }
            set { _ColumnWidths = value; }
        }

        private bool _ShowBorder;
        public bool ShowBorder
        {
            get { return _ShowBorder; }
            set { _ShowBorder = value; }
        }

        private string _InnerTab = "";
        public string InnerTab
        {
            get { return _InnerTab; }
            set { _InnerTab = value; }
        }

        private bool _CreateTab;
        public bool CreateTab
        {
            get { return _CreateTab; }
            set { _CreateTab = value; }
        }

        private bool _Collapsing;
        public bool Collapsing
        {
            get { return _Collapsing; }
            set { _Collapsing = value; }
        }

        private bool _IsCollapsed;
        public bool IsCollapsed
        {
            get { return _IsCollapsed; }
            set { _IsCollapsed = value; }
        }

        private string _BorderColor = "Black";
        public string BorderColor
        {
            get { return _BorderColor; }
            set { _BorderColor = value; }
        }

        private string _BackColor = "";
        public string BackColor
        {
            get { return _BackColor; }
            set { _BackColor = value; }
        }

        /// <summary>
        /// Created on first access. It is excluded from script and XML serialization, and Serialize
        /// does not write controls either.
        /// </summary>
        private List<FormControl> _Controls;
        [System.Web.Script.Serialization.ScriptIgnore]
        [XmlIgnore]
        public List<FormControl> Controls
        {
            get
            {
                if (_Controls == null)
                {
                    _Controls = new List<FormControl>();
                }
                return _Controls;
            }
        }

        /// <summary>
        /// Returns the highest GridRow among visible controls plus one, ignoring row spans. For
        /// example, a control at row 2 spanning 3 rows gives 3. Because maxRow starts at 0, a
        /// non-empty list whose controls are all hidden gives 1.
        /// </summary>
        public int GetRowCount()
        {
            if (this.Controls.Count == 0)
            {
                return 0;
            }
            int maxRow = 0;
            foreach (FormControl ctrl in this.Controls)
            {
                if (!ctrl.IsHidden)
                    if (ctrl.GridRow > maxRow)
                    {
                        maxRow = ctrl.GridRow;
                    }
            }
            return maxRow + 1; // maxRow is index, we need the count!
        }

        /// <summary>
        /// Matches only a control whose top-left cell is exactly (row, col). Cells covered by a
        /// span return null here.
        /// </summary>
        public FormControl GetControlOfCell(int row, int col)
        {
            if (this.Controls.Count == 0)
            {
                return null;
            }

            foreach (FormControl ctrl in this.Controls)
            {
                if (!ctrl.IsHidden)
                    if (ctrl.GridRow == row)
                        if (ctrl.GridColumn == col)
                            return ctrl;
            }
            return null;
        }

        /// <summary>
        /// Also matches cells covered by a span. A control at row 1, column 0 with GridRowSpan 2
        /// and GridColumnSpan 1 matches (2, 0) because 1 &lt; 2 and 1 + 2 &gt; 2. It does not match
        /// (3, 0), since 3 &gt; 3 is false. The first visible control in list order wins.
        /// </summary>
        public FormControl GetControlInsideCell(int row, int col)
        {
            if (this.Controls.Count == 0)
            {
                return null;
            }

            foreach (FormControl ctrl in this.Controls)
            {
                if (!ctrl.IsHidden)
                    if (ctrl.GridRow == row || (ctrl.GridRow < row && ctrl.GridRow + ctrl.GridRowSpan > row)) // control can span over more than one row !
                        if (ctrl.GridColumn == col || (ctrl.GridColumn < col && ctrl.GridColumn + ctrl.GridColumnSpan > col)) // control can span over more than one column !
                            return ctrl;
            }
            return null;
        }

        /// <summary>
        /// Returns the width for column col, or an empty string when ColumnWidths is empty or has
        /// too few entries. For "30%;70%", column 1 gives "70%" and column 2 gives "".
        /// </summary>
        public string GetWidth(int col)
        {
            string width = "";
            if (!string.IsNullOrEmpty(this.ColumnWidths))
            {
                string[] colWidths = this.ColumnWidths.Split(";".ToCharArray());
                if (colWidths.Length > col)
                {
                    width = colWidths[col];
                }
            }
            return width;
        }

        [System.Web.Script.Serialization.ScriptIgnore]
        [XmlIgnore]
        public FormTab ParentTab { get; set; }

        [System.Web.Script.Serialization.ScriptIgnore]
        [XmlIgnore]
        public string TabID { get; set; }

        /// <summary>
        /// Removes the section from the old tab's list before attaching it to the new one, and a
        /// null tab just detaches it. Every control's ParentTab is then set to the same tab.
        /// </summary>
        public void ChangeParent(FormTab tab)
        {
            if (this.ParentTab != null)
            {
                this.ParentTab.Sections.Remove(this);
            }
            this.ParentTab = tab;
            if (tab != null)
            {
                tab.Sections.Add(this);               
            }

            foreach (FormControl ctrl in this.Controls)
            {
                ctrl.ParentTab = tab;
            }
        }

        /// <summary>
        /// Produces an empty element, so the controls are not included. Reading ID here creates one
        /// if none is set.
        /// </summary>
        public string Serialize()
        {
            StringBuilder sb = new StringBuilder();

            sb.Append("<Section ");
            if (!string.IsNullOrEmpty(ID))
                sb.Append("ID=\"" + Utils.ClearXml(ID) + "\" ");
            if (!string.IsNullOrEmpty(Key))
                sb.Append("Key=\"" + Utils.ClearXml(Key) + "\" ");
            if (!string.IsNullOrEmpty(ParentTabSection))
                sb.Append("ParentTabSection=\"" + Utils.ClearXml(ParentTabSection) + "\" ");
            if (!string.IsNullOrEmpty(Placeholder))
                sb.Append("Placeholder=\"" + Utils.ClearXml(Placeholder) + "\" ");
            if (!string.IsNullOrEmpty(Header))
                sb.Append("Header=\"" + Utils.ClearXml(Header) + "\" ");
            if (!string.IsNullOrEmpty(InnerTab))
                sb.Append("InnerTab=\"" + Utils.ClearXml(InnerTab) + "\" ");

            // The parent tab is stored as its ID, which Deserialize reads into TabID.
            if (this.ParentTab != null)
                sb.Append("Tab=\"" + Utils.ClearXml(this.ParentTab.ID) + "\" ");

            // Columns and BorderWidth are always written, while the other attributes are written
            // only when they are non-empty, true or non-zero.
            sb.Append("Columns=\"" + this.Columns.ToString() + "\" ");
            if (!string.IsNullOrEmpty(ColumnWidths))
                sb.Append("ColumnWidths=\"" + Utils.ClearXml(ColumnWidths) + "\" ");
            // Booleans are written only when true, so their text is always "True", and an absent
            // attribute leaves the default false on reading.
            if (ShowBorder)
                sb.Append("ShowBorder=\"" + (ShowBorder ? "True" : "False") + "\" ");
            if (IsCollapsed)
                sb.Append("IsCollapsed=\"" + (IsCollapsed ? "True" : "False") + "\" ");
            if (Collapsing)
                sb.Append("Collapsing=\"" + (Collapsing ? "True" : "False") + "\" ");
            if (CornerRadius != 0)
                sb.Append("CornerRadius=\"" + CornerRadius.ToString() + "\" ");
            sb.Append("BorderWidth=\"" + BorderWidth.ToString() + "\" ");
            if (BorderColor != "")
                sb.Append("BorderColor=\"" + BorderColor + "\" ");
            if (BackColor != "")
                sb.Append("BackColor=\"" + BackColor + "\" ");

            sb.Append(" >\n");
            sb.Append("</Section>\n");
            return sb.ToString();
        }

        /// <summary>
        /// Only attributes that are present overwrite the current values, and absent ones keep the
        /// defaults or earlier values.
        /// </summary>
        public void Deserialize(XElement sc)
        {
            if (sc.Attribute("ID") != null)
            {
                ID = sc.Attribute("ID").Value;
            }
            if (sc.Attribute("Key") != null)
            {
                Key = sc.Attribute("Key").Value;
            }
            if (sc.Attribute("ParentTabSection") != null)
            {
                ParentTabSection = sc.Attribute("ParentTabSection").Value;
            }
            if (sc.Attribute("Placeholder") != null)
            {
                Placeholder = sc.Attribute("Placeholder").Value;
            }
            if (sc.Attribute("Header") != null)
            {
                Header = sc.Attribute("Header").Value;
            }
            if (sc.Attribute("InnerTab") != null)
            {
                InnerTab = sc.Attribute("InnerTab").Value;
            }
            if (sc.Attribute("ColumnWidths") != null)
            {
                ColumnWidths = sc.Attribute("ColumnWidths").Value;
            }
            if (sc.Attribute("ShowBorder") != null)
            {
                // The comparison is exact and case-sensitive, so "true" reads as false.
                ShowBorder = sc.Attribute("ShowBorder").Value == "True";
            }
            if (sc.Attribute("IsCollapsed") != null)
            {
                IsCollapsed = sc.Attribute("IsCollapsed").Value == "True";
            }
            if (sc.Attribute("Collapsing") != null)
            {
                Collapsing = sc.Attribute("Collapsing").Value == "True";
            }
            if (sc.Attribute("Columns") != null)
            {
                int columns = 2;
                // When parsing fails, TryParse sets the out value to 0 and discards the initial 2.
                // For example, "abc" becomes 0, which the Columns setter raises to 1.
                int.TryParse(sc.Attribute("Columns").Value, out columns);
                Columns = columns;
            }
            if (sc.Attribute("BorderWidth") != null)
            {
                int borderW = 1;
                // A non-numeric BorderWidth becomes 0, not the initial 1.
                int.TryParse(sc.Attribute("BorderWidth").Value, out borderW);
                BorderWidth = borderW;
            }

            if (sc.Attribute("CornerRadius") != null)
            {
                int cornerRadius = 0;
                int.TryParse(sc.Attribute("CornerRadius").Value, out cornerRadius);
                CornerRadius = cornerRadius;
            }
            if (sc.Attribute("BorderColor") != null)
            {
                BorderColor = sc.Attribute("BorderColor").Value;
            }
            if (sc.Attribute("BackColor") != null)
            {
                BackColor = sc.Attribute("BackColor").Value;
            }
            if (sc.Attribute("Tab") != null)
            {
                // Only the ID is stored here, and ParentTab stays unset until something resolves
                // it to a FormTab.
                TabID = sc.Attribute("Tab").Value;
            }
        }
    }
}
