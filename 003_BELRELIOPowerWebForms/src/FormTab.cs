/*
 * Holds one tab of a form: a header, an ID, a lazy-loading flag, an HTML template, and lazily
 * created lists of TabSection items and FormSection objects. FormSection.ChangeParent adds
 * sections to this tab's Sections list and removes them from it.
 */
using System;
using System.Web.UI;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms
{
    public class FormTab
    {
        private string _Header;
        private string _ID;
        private bool _LazyLoading;

        public string Header
        {
            get { return _Header; }
            set { _Header = value; }
        }
        public string ID
        {
            get
            {
                // Generates an uppercase GUID the first time the ID is read while empty, and later
                // reads return that same ID.
                if (string.IsNullOrEmpty(_ID))
                {
                    _ID = Guid.NewGuid().ToString().ToUpper(Utils.CI_US);
                }
                return _ID;
            }
            set { _ID = value; }
        }

        public bool LazyLoading
        {
            get { return _LazyLoading; }
            set { _LazyLoading = value; }
        }

        public string HTMLTemplate
        {
            get;
            set;
        }

        private List<TabSection> _TabSections;
        /// <summary>
        /// Can be replaced through its setter, while Sections has only a getter, so callers change
        /// that list's contents in place.
        /// </summary>
        public List<TabSection> TabSections
        {
            get 
            {
                if (_TabSections == null)
                {
                    _TabSections = new List<TabSection>();
                }
                return _TabSections; 
            }
            set { _TabSections = value; }
        }

        private List<FormSection> _Sections;

        public List<FormSection> Sections
        {
            get
            {
                if (_Sections == null)
                {
                    _Sections = new List<FormSection>();
                }
                return _Sections;
            }
        }
    }
}
