using System;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms.PWFWebServices
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://forms-services.example/")]
    public class FormTab
    {

        private string headerField;

        private string iDField;

        private bool lazyLoadingField;

        private TabSection[] tabSectionsField;

        private FormSection[] sectionsField;

        private string hTMLTemplateField;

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

        public bool LazyLoading
        {
            get
            {
                return this.lazyLoadingField;
            }
            set
            {
                this.lazyLoadingField = value;
            }
        }

        public TabSection[] TabSections
        {
            get
            {
                return this.tabSectionsField;
            }
            set
            {
                this.tabSectionsField = value;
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

        public string HTMLTemplate
        {
            get
            {
                return this.hTMLTemplateField;
            }
            set
            {
                this.hTMLTemplateField = value;
            }
        }
    }
}
