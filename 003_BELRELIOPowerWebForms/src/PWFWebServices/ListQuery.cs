using System;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms.PWFWebServices
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://forms-services.example/")]
    public class ListQuery
    {

        private string nameField;

        private string entityField;

        private string urlField;

        private string listIdField;

        private string viewIdField;

        private int maxRowsField;

        private string sortFieldField;

        private bool sortAscendingField;

        private bool fieldsAsValuesField;

        private bool isDirtyField;

        private SearchSpec[] criteriaField;

        private string[] attributesField;

        private string[] groupByFieldsField;

        private string[] summaryFieldsField;

        private string[] attributeHeadersField;

        private string criteriaAsStringField;

        private string attributesAsStringField;

        private string attributeHeadersAsStringField;

        private string groupByFieldsAsStringField;

        private string summaryFieldsAsStringField;

        public string Name
        {
            get
            {
                return this.nameField;
            }
            set
            {
                this.nameField = value;
            }
        }

        public string Entity
        {
            get
            {
                return this.entityField;
            }
            set
            {
                this.entityField = value;
            }
        }

        public string Url
        {
            get
            {
                return this.urlField;
            }
            set
            {
                this.urlField = value;
            }
        }

        public string ListId
        {
            get
            {
                return this.listIdField;
            }
            set
            {
                this.listIdField = value;
            }
        }

        public string ViewId
        {
            get
            {
                return this.viewIdField;
            }
            set
            {
                this.viewIdField = value;
            }
        }

        public int MaxRows
        {
            get
            {
                return this.maxRowsField;
            }
            set
            {
                this.maxRowsField = value;
            }
        }

        public string SortField
        {
            get
            {
                return this.sortFieldField;
            }
            set
            {
                this.sortFieldField = value;
            }
        }

        public bool SortAscending
        {
            get
            {
                return this.sortAscendingField;
            }
            set
            {
                this.sortAscendingField = value;
            }
        }

        public bool FieldsAsValues
        {
            get
            {
                return this.fieldsAsValuesField;
            }
            set
            {
                this.fieldsAsValuesField = value;
            }
        }

        public bool IsDirty
        {
            get
            {
                return this.isDirtyField;
            }
            set
            {
                this.isDirtyField = value;
            }
        }

        public SearchSpec[] Criteria
        {
            get
            {
                return this.criteriaField;
            }
            set
            {
                this.criteriaField = value;
            }
        }

        public string[] Attributes
        {
            get
            {
                return this.attributesField;
            }
            set
            {
                this.attributesField = value;
            }
        }

        public string[] GroupByFields
        {
            get
            {
                return this.groupByFieldsField;
            }
            set
            {
                this.groupByFieldsField = value;
            }
        }

        public string[] SummaryFields
        {
            get
            {
                return this.summaryFieldsField;
            }
            set
            {
                this.summaryFieldsField = value;
            }
        }

        public string[] AttributeHeaders
        {
            get
            {
                return this.attributeHeadersField;
            }
            set
            {
                this.attributeHeadersField = value;
            }
        }

        public string CriteriaAsString
        {
            get
            {
                return this.criteriaAsStringField;
            }
            set
            {
                this.criteriaAsStringField = value;
            }
        }

        public string AttributesAsString
        {
            get
            {
                return this.attributesAsStringField;
            }
            set
            {
                this.attributesAsStringField = value;
            }
        }

        public string AttributeHeadersAsString
        {
            get
            {
                return this.attributeHeadersAsStringField;
            }
            set
            {
                this.attributeHeadersAsStringField = value;
            }
        }

        public string GroupByFieldsAsString
        {
            get
            {
                return this.groupByFieldsAsStringField;
            }
            set
            {
                this.groupByFieldsAsStringField = value;
            }
        }

        public string SummaryFieldsAsString
        {
            get
            {
                return this.summaryFieldsAsStringField;
            }
            set
            {
                this.summaryFieldsAsStringField = value;
            }
        }
    }
}
