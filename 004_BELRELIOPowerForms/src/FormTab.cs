namespace BELRELIO.PowerForms
{
    using System;
    using System.Collections.Generic;
    using BELRELIO.PowerForms.Core;

    /// <summary>
    /// One tab of a form: its header and the sections and tab sections laid out on it.
    /// </summary>
    public class FormTab
    {
        private List<FormSection> _Sections;
        private List<TabSection> _TabSections;
        private string _ID;

        public string ID
        {
            get
            {
                // As in FormSection.ID, an empty ID becomes a new upper-case GUID on first read.
                if (string.IsNullOrEmpty(_ID))
                    _ID = Guid.NewGuid().ToString().ToUpper(Localizer.CI_US);

                return _ID;
            }
            set { _ID = value; }
        }

        public string Header { get; set; }

        public bool LazyLoading { get; set; }

        public List<FormSection> Sections
        {
            get
            {
                if (_Sections == null)
                    _Sections = new List<FormSection>();

                return _Sections;
            }
        }

        public List<TabSection> TabSections
        {
            get
            {
                if (_TabSections == null)
                    _TabSections = new List<TabSection>();

                return _TabSections;
            }
        }
    }
}
