/*
 * Models one section of a form: a grid of FormControl items that belongs to a FormTab, with layout
 * and appearance settings. Most setters clamp numeric input and raise PropertyChanged so bound
 * views can refresh. The cell queries look only at controls that are not hidden and read each
 * control's GridRow and GridColumn. CreateGrid turns the row count, Columns and the
 * semicolon-separated ColumnWidths into a SectionGrid and keeps it in Grid. ChangeParent moves the
 * section between tabs and keeps the tab's Sections list, the controls' ParentTab and
 * ParentTabSection in step.
 */
namespace BELRELIO.PowerForms
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows;
    using System.Windows.Controls;
    using BELRELIO.PowerForms.Core;

    public class FormSection : INotifyPropertyChanged
    {
        private List<FormControl> _Controls;
        private string _Header;
        private string _ID;
        private string _InnerTab = "";
        private string _Key;
        private string _ParentTabSection;
        private string _BorderColor = "";
        private string _BackColor = "";
        /// <summary>
        /// Two columns unless set otherwise; the Columns setter keeps this at 1 or more, so
        /// CreateGrid always builds at least one column.
        /// </summary>
        private int _Columns = 2;
        private int _CornerRadius = 0;
        private int _BorderWidth = 1;
        /// <summary>
        /// Semicolon-separated widths, one per column, read by GetWidth and CreateGrid; an entry
        /// may be empty, "*", "auto" or a number.
        /// </summary>
        private string _ColumnWidths;
        private bool _ShowBorder;
        private bool _Collapsing;
        private bool _IsCollapsed;

        public string Header
        {
            get { return _Header; }
            set { _Header = value; OnPropertyChanged("Header"); }
        }

        public string ID
        {
            // The first read while the ID is unset assigns an upper-case GUID. An ID later set to
            // null or empty is replaced by a new GUID on the next read.
            get
            {
                if (string.IsNullOrEmpty(_ID))
                    _ID = Guid.NewGuid().ToString().ToUpper(Localizer.CI_US);

                return _ID;
            }
            set
            {
                _ID = value;
                OnPropertyChanged("ID");
            }
        }

        public string Key
        {
            get { return _Key; }
            set { _Key = value; OnPropertyChanged("Key"); }
        }

        public string ParentTabSection
        {
            get { return _ParentTabSection; }
            set { _ParentTabSection = value; OnPropertyChanged("ParentTabSection"); }
        }

        public int Columns
        {
            get { return _Columns; }
            set
            {
                if (value < 1)
                    value = 1;

                _Columns = value;
                OnPropertyChanged("Columns");
            }
        }

        public int CornerRadius
        {
            get { return _CornerRadius; }
            set
            {
                // Negative values become 0; BorderWidth below is clamped the same way.
                if (value < 0)
                    value = 0;

                _CornerRadius = value;
                OnPropertyChanged("CornerRadius");
            }
        }

        public int BorderWidth
        {
            get { return _BorderWidth; }
            set
            {
                if (value < 0)
                    value = 0;

                _BorderWidth = value;
                OnPropertyChanged("BorderWidth");
            }
        }

        public string ColumnWidths
        {
            get { return _ColumnWidths; }
            set { _ColumnWidths = value; OnPropertyChanged("ColumnWidths"); }
        }

        public bool ShowBorder
        {
            get { return _ShowBorder; }
            set { _ShowBorder = value; OnPropertyChanged("ShowBorder"); }
        }

        public string InnerTab
        {
            get { return _InnerTab; }
            set { _InnerTab = value; }
        }

        public bool Collapsing
        {
            get { return _Collapsing; }
            set { _Collapsing = value; OnPropertyChanged("Collapsing"); }
        }

        public bool IsCollapsed
        {
            get { return _IsCollapsed; }
            set { _IsCollapsed = value; OnPropertyChanged("IsCollapsed"); }
        }

        public string BorderColor
        {
            get { return _BorderColor; }
            set { _BorderColor = value; OnPropertyChanged("BorderColor"); }
        }

        public string BackColor
        {
            get { return _BackColor; }
            set { _BackColor = value; OnPropertyChanged("BackColor"); }
        }

        public List<FormControl> Controls
        {
            get
            {
                // Created on first access, so callers never get null and can add controls directly
                // to the returned list.
                if (_Controls == null)
                    _Controls = new List<FormControl>();

                return _Controls;
            }
        }

        // Methods
        public int GetRowCount()
        {
            if (this.Controls.Count == 0)
                return 0;

            // Returns the highest GridRow among visible controls plus one, e.g. visible controls
            // at rows 0 and 3 give 4. Row spans are not counted, and a section whose controls are
            // all hidden still gives 1.
            int num = 0;

            foreach (FormControl ctrl in Controls)
            {
                if ((!ctrl.IsHidden) && (ctrl.GridRow > num))
                    num = ctrl.GridRow;
            }

            return (num + 1);
        }

        public FormControl GetControlOfCell(int row, int col)
        {
            if (Controls.Count == 0)
                return null;

            foreach (FormControl ctrl in Controls)
            {
                // Matches only a control whose top-left cell is exactly (row, col); the first such
                // control in list order is returned.
                if ((!ctrl.IsHidden) && (ctrl.GridRow == row) && (ctrl.GridColumn == col))
                    return ctrl;

            }

            return null;
        }

        public FormControl GetControlInsideCell(int row, int col)
        {
            if (Controls.Count == 0)
                return null;

            foreach (FormControl ctrl in Controls)
            {
                if (ctrl.IsHidden)
                    continue;

                // A control covers rows GridRow through GridRow + GridRowSpan - 1, so one at row 1
                // with span 2 matches rows 1 and 2 but not 3. Columns are tested the same way, and
                // the first covering control in list order wins.
                if ((ctrl.GridRow == row) || ((ctrl.GridRow < row) && ((ctrl.GridRow + ctrl.GridRowSpan) > row)))
                {
                    if ((ctrl.GridColumn == col) || ((ctrl.GridColumn < col) && ((ctrl.GridColumn + ctrl.GridColumnSpan) > col)))
                    {
                        return ctrl;
                    }
                }

            }

            return null;
        }

        public string GetWidth(int col)
        {
            // Returns the col-th ColumnWidths entry as written, or an empty string when no widths
            // are set or the list has fewer than col + 1 entries.
            string ret = "";

            if (!string.IsNullOrEmpty(ColumnWidths))
            {
                string[] vals = ColumnWidths.Split(";".ToCharArray());

                if (vals.Length > col)
                    ret = vals[col];
            }

            return ret;
        }

        // Utility properties
        public FormTab ParentTab { get; set; }
        public SectionGrid Grid { get; set; }

        // Utility methods
        public SectionGrid CreateGrid(bool addBlankRow)
        {
            SectionGrid grd = new SectionGrid(this);
            Grid = grd;
            int rows = GetRowCount();
            int cols = Columns;

            // The extra row sits below the last row used by a visible control.
            if (addBlankRow)
                rows++;

            for (int i = 0; i < rows; i++)
            {
                // Every row is Auto height, so it sizes to its content.
                grd.RowDefinitions.Add(new RowDefinition()
                {
                    Height = new GridLength(1, GridUnitType.Auto)
                });
            }

            string[] cw = null;

            if (!string.IsNullOrEmpty(ColumnWidths))
                cw = ColumnWidths.Split(";".ToCharArray());

            for (int i = 0; i < cols; i++)
            {
                ColumnDefinition cd = new ColumnDefinition();
                
                if (cw != null)
                {
                    if (cw.Length > i)
                    {
                        // For "*;auto;120", column 0 gets 1*, column 1 gets Auto and column 2 a
                        // fixed 120. The "auto" test ignores case.
                        if (string.IsNullOrEmpty(cw[i]) || (cw[i] == "*"))
                        {
                            cd.Width = new GridLength(1, GridUnitType.Star);
                        }
                        else if (cw[i].ToLower(Localizer.CI_US) == "auto")
                        {
                            cd.Width = new GridLength(1, GridUnitType.Auto);
                        }
                        else
                        {
                            try
                            {
                                double w = Convert.ToDouble(cw[i]);
                                cd.Width = new GridLength(w);
                            }
                            catch { }
                        }
                    }
                }

                grd.ColumnDefinitions.Add(cd);
            }

            return grd;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        private void OnPropertyChanged(string propertyName)
        {
            // Skipped when no handler is attached.
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        // Change parent stuff
        public void ChangeParent(FormTab tab)
        {
            // Detaches from the old tab first. Passing the same tab removes and re-adds the
            // section, which moves it to the end of that tab's Sections.
            if (ParentTab != null)
            {
                ParentTab.Sections.Remove(this);
            }

            ParentTab = tab;

            if (tab != null)
            {
                tab.Sections.Add(this);
            }

            // Each control's ParentTab follows the section, and is set to null when tab is null.
            foreach (FormControl ctrl in Controls)
            {
                ctrl.ParentTab = tab;
            }

            // Places the section under the new tab's first TabSection; with a null tab,
            // ParentTabSection keeps its old value.
            if (tab != null)
                ParentTabSection = tab.TabSections[0].ID;
        }
    }
}
