using System;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms.PWFWebServices
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://forms-services.example/")]
    public class List
    {

        private ContentType selectedContentTypeField;

        private User currentUserField;

        private Field[] fieldsField;

        private ContentType[] contentTypesField;

        private ListView[] viewsField;

        private string idField;

        private string titleField;

        private string urlField;

        private string baseTypeField;

        private bool enableAttachmentsField;

        private bool userCanViewField;

        private bool userCanInsertField;

        private bool userCanUpdateField;

        private bool userCanDeleteField;

        private bool userCanManageField;

        private bool userCanInsertConfListField;

        private bool userCanUpdateConfListField;

        private string languageCodeField;

        private string languageNameField;

        private string localeField;

        private uint lCIDField;

        private string calendarTypeField;

        private int hijriAdjustmentField;

        private string newFormUrlField;

        private string editFormUrlField;

        private string displayFormUrlField;

        private int sPVersionField;

        public ContentType SelectedContentType
        {
            get
            {
                return this.selectedContentTypeField;
            }
            set
            {
                this.selectedContentTypeField = value;
            }
        }

        public User CurrentUser
        {
            get
            {
                return this.currentUserField;
            }
            set
            {
                this.currentUserField = value;
            }
        }

        public Field[] Fields
        {
            get
            {
                return this.fieldsField;
            }
            set
            {
                this.fieldsField = value;
            }
        }

        public ContentType[] ContentTypes
        {
            get
            {
                return this.contentTypesField;
            }
            set
            {
                this.contentTypesField = value;
            }
        }

        public ListView[] Views
        {
            get
            {
                return this.viewsField;
            }
            set
            {
                this.viewsField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string ID
        {
            get
            {
                return this.idField;
            }
            set
            {
                this.idField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Title
        {
            get
            {
                return this.titleField;
            }
            set
            {
                this.titleField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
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

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string BaseType
        {
            get
            {
                return this.baseTypeField;
            }
            set
            {
                this.baseTypeField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool EnableAttachments
        {
            get
            {
                return this.enableAttachmentsField;
            }
            set
            {
                this.enableAttachmentsField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanView
        {
            get
            {
                return this.userCanViewField;
            }
            set
            {
                this.userCanViewField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanInsert
        {
            get
            {
                return this.userCanInsertField;
            }
            set
            {
                this.userCanInsertField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanUpdate
        {
            get
            {
                return this.userCanUpdateField;
            }
            set
            {
                this.userCanUpdateField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanDelete
        {
            get
            {
                return this.userCanDeleteField;
            }
            set
            {
                this.userCanDeleteField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanManage
        {
            get
            {
                return this.userCanManageField;
            }
            set
            {
                this.userCanManageField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanInsertConfList
        {
            get
            {
                return this.userCanInsertConfListField;
            }
            set
            {
                this.userCanInsertConfListField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public bool UserCanUpdateConfList
        {
            get
            {
                return this.userCanUpdateConfListField;
            }
            set
            {
                this.userCanUpdateConfListField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string LanguageCode
        {
            get
            {
                return this.languageCodeField;
            }
            set
            {
                this.languageCodeField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string LanguageName
        {
            get
            {
                return this.languageNameField;
            }
            set
            {
                this.languageNameField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Locale
        {
            get
            {
                return this.localeField;
            }
            set
            {
                this.localeField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public uint LCID
        {
            get
            {
                return this.lCIDField;
            }
            set
            {
                this.lCIDField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CalendarType
        {
            get
            {
                return this.calendarTypeField;
            }
            set
            {
                this.calendarTypeField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int HijriAdjustment
        {
            get
            {
                return this.hijriAdjustmentField;
            }
            set
            {
                this.hijriAdjustmentField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string NewFormUrl
        {
            get
            {
                return this.newFormUrlField;
            }
            set
            {
                this.newFormUrlField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string EditFormUrl
        {
            get
            {
                return this.editFormUrlField;
            }
            set
            {
                this.editFormUrlField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string DisplayFormUrl
        {
            get
            {
                return this.displayFormUrlField;
            }
            set
            {
                this.displayFormUrlField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int SPVersion
        {
            get
            {
                return this.sPVersionField;
            }
            set
            {
                this.sPVersionField = value;
            }
        }
    }
}
