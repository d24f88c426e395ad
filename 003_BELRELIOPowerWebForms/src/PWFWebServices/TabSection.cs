using System;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms.PWFWebServices
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://forms-services.example/")]
    public class TabSection
    {

        private string headerField;

        private string iDField;

        private string widthField;

        private int gridRowField;

        private int gridRowSpanField;

        private int gridColumnField;

        private int gridColumnSpanField;

        private FormSection[] sectionsField;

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

        public string Width
        {
            get
            {
                return this.widthField;
            }
            set
            {
                this.widthField = value;
            }
        }

        public int GridRow
        {
            get
            {
                return this.gridRowField;
            }
            set
            {
                this.gridRowField = value;
            }
        }

        public int GridRowSpan
        {
            get
            {
                return this.gridRowSpanField;
            }
            set
            {
                this.gridRowSpanField = value;
            }
        }

        public int GridColumn
        {
            get
            {
                return this.gridColumnField;
            }
            set
            {
                this.gridColumnField = value;
            }
        }

        public int GridColumnSpan
        {
            get
            {
                return this.gridColumnSpanField;
            }
            set
            {
                this.gridColumnSpanField = value;
            }
        }

        public FormSection[] Sections
        {
            get
            {
                return this.sectionsField;
            }
            set
            {
                this.sectionsField = value;
            }
        }
    }
}
