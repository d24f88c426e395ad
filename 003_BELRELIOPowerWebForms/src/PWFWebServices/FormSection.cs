using System;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms.PWFWebServices
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://forms-services.example/")]
    public class FormSection
    {

        private string headerField;

        private string iDField;

        private string placeholderField;

        private string keyField;

        private string parentTabSectionField;

        private int columnsField;

        private int cornerRadiusField;

        private int borderWidthField;

        private string columnWidthsField;

        private bool showBorderField;

        private string innerTabField;

        private bool createTabField;

        private bool collapsingField;

        private bool isCollapsedField;

        private string borderColorField;

        private string backColorField;

        public string Header
        {
            get
            {
                return this.headerField;
            }
            set
            {
                this.headerField = value;
            }
        }

        public string ID
        {
            get
            {
                return this.iDField;
            }
            set
            {
                this.iDField = value;
            }
        }

        public string Placeholder
        {
            get
            {
                return this.placeholderField;
            }
            set
            {
                this.placeholderField = value;
            }
        }

        public string Key
        {
            get
            {
                return this.keyField;
            }
            set
            {
                this.keyField = value;
            }
        }

        public string ParentTabSection
        {
            get
            {
                return this.parentTabSectionField;
            }
            set
            {
                this.parentTabSectionField = value;
            }
        }

        public int Columns
        {
            get
            {
                return this.columnsField;
            }
            set
            {
                this.columnsField = value;
            }
        }

        public int CornerRadius
        {
            get
            {
                return this.cornerRadiusField;
            }
            set
            {
                this.cornerRadiusField = value;
            }
        }

        public int BorderWidth
        {
            get
            {
                return this.borderWidthField;
            }
            set
            {
                this.borderWidthField = value;
            }
        }

        public string ColumnWidths
        {
            get
            {
                return this.columnWidthsField;
            }
            set
            {
                this.columnWidthsField = value;
            }
        }

        public bool ShowBorder
        {
            get
            {
                return this.showBorderField;
            }
            set
            {
                this.showBorderField = value;
            }
        }

        public string InnerTab
        {
            get
            {
                return this.innerTabField;
            }
            set
            {
                this.innerTabField = value;
            }
        }

        public bool CreateTab
        {
            get
            {
                return this.createTabField;
            }
            set
            {
                this.createTabField = value;
            }
        }

        public bool Collapsing
        {
            get
            {
                return this.collapsingField;
            }
            set
            {
                this.collapsingField = value;
            }
        }

        public bool IsCollapsed
        {
            get
            {
                return this.isCollapsedField;
            }
            set
            {
                this.isCollapsedField = value;
            }
        }

        public string BorderColor
        {
            get
            {
                return this.borderColorField;
            }
            set
            {
                this.borderColorField = value;
            }
        }

        public string BackColor
        {
            get
            {
                return this.backColorField;
            }
            set
            {
                this.backColorField = value;
            }
        }
    }
}
