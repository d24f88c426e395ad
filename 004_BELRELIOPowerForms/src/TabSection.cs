/*
 * Describes one area within a tab that sits at a grid position, spans rows and columns, and holds
 * an ordered list of FormSection objects. Its ID is generated on first read when unset, the grid
 * setters clamp their input, and each property setter raises PropertyChanged so bound views can
 * follow changes.
 */
namespace BELRELIO.PowerForms
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows.Controls;
    using BELRELIO.PowerForms.Core;

    public class TabSection : INotifyPropertyChanged
    {
        private List<FormSection> _Sections;
        private string _Header;
        private string _ID;
        /// <summary>
        /// Position defaults to row 0, column 0 with a 1x1 span. The setters keep position at 0 or
        /// more and spans at 1 or more, so a span of 0 becomes 1.
        /// </summary>
        private int _GridRow;
        private int _GridRowSpan = 1;
        private int _GridColumn;
        private int _GridColumnSpan = 1;

        /// <summary>
        /// Public field rather than property, so assigning it raises no PropertyChanged.
        /// </summary>
        public StackPanel Stack;

        public string Header
        {
            get { return _Header; }
            set
            {
                _Header = value;
                OnPropertyChanged("Header");
            }
        }

        public string ID
        {
            get
            {
                // The first read while unset assigns an upper-case GUID, so an ID set to null or
                // empty is replaced on the next read.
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

        public int GridRow
        {
            get { return _GridRow; }
            set { if (value < 0) value = 0; _GridRow = value; OnPropertyChanged("GridRow"); }
        }

        public int GridRowSpan
        {
            get { return _GridRowSpan; }
            set { if (value < 1) value = 1; _GridRowSpan = value; OnPropertyChanged("GridRowSpan"); }
        }

        public int GridColumn
        {
            get { return _GridColumn; }
            set { if (value < 0) value = 0; _GridColumn = value; OnPropertyChanged("GridColumn"); }
        }

        public int GridColumnSpan
        {
            get { return _GridColumnSpan; }
            set { if (value < 1) value = 1; _GridColumnSpan = value; OnPropertyChanged("GridColumnSpan"); }
        }

        public List<FormSection> Sections
        {
            get
            {
                // Created on first access, so callers never get null and can add sections
                // directly.
                if (_Sections == null)
                    _Sections = new List<FormSection>();

                return _Sections;
            }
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
    }
}
