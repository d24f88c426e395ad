/*
 * Holds a snapshot of a SharePoint list. The SPList constructor copies the list's identity, the
 * current user's list permissions, regional and language settings, and the current user with their
 * groups. FixFormUrls is called separately and fills the new, edit and display form paths from a
 * content type. Neither constructor touches Fields, ContentTypes, Views or SelectedContentType.
 * Scalar values are marked as XML attributes.
 */
using System;
using System.Collections.Generic;
using Microsoft.SharePoint;
using Microsoft.SharePoint.WebControls;
using Microsoft.SharePoint.Taxonomy;
using Microsoft.Office.Server.UserProfiles;
using BELRELIO.PowerWebForms.PWFLicensing;
using System.Text.RegularExpressions;
using System.Xml.Serialization;
using System.Xml;
using System.Globalization;
using Microsoft.SharePoint.Administration;

namespace BELRELIO.PowerWebForms
{
    public class List
    {
        
        /// <summary>
        /// Stored already upper-cased. The getter maps null to "" and upper-cases again, so ID
        /// never reads as null. The constructor stores "{" + GUID + "}" in upper case, so compare
        /// against IDs from other sources without regard to case.
        /// </summary>
        private string _ID;
        [XmlAttribute]
        public string ID {
            get
            {
                if (_ID == null) return "";
                return _ID.ToUpper(Utils.CI_US);
            }
            set
            {
                if (value == null) _ID = ""; else _ID = value.ToUpper(Utils.CI_US);
            }
        }


        [XmlAttribute]
        public string Title { get; set; }
        [XmlAttribute]
        public string Url { get; set; }
        [XmlAttribute]
        public string BaseType { get; set; }
        [XmlAttribute]
        public bool EnableAttachments { get; set; }

        [XmlAttribute]
        public bool UserCanView { get; set; }
        [XmlAttribute]
        public bool UserCanInsert { get; set; }
        [XmlAttribute]
        public bool UserCanUpdate { get; set; }
        [XmlAttribute]
        public bool UserCanDelete { get; set; }
        [XmlAttribute]
        public bool UserCanManage { get; set; }
        [XmlAttribute]
        public bool UserCanInsertConfList { get; set; }
        [XmlAttribute]
        public bool UserCanUpdateConfList { get; set; }

        [XmlAttribute]
        public string LanguageCode { get; set; }
        [XmlAttribute]
        public string LanguageName { get; set; }
        [XmlAttribute]
        public string Locale { get; set; }
        [XmlAttribute]
        public uint LCID { get; set; }
        [XmlAttribute]
        public string CalendarType { get; set; }
        [XmlAttribute]
        public int HijriAdjustment { get; set; }

        [XmlAttribute]
        public string NewFormUrl { get; set; }
        [XmlAttribute]
        public string EditFormUrl { get; set; }
        [XmlAttribute]
        public string DisplayFormUrl { get; set; }

        /// <summary>
        /// The major build number of the local farm, read in the SPList constructor.
        /// </summary>
        [XmlAttribute]
        public int SPVersion { get; set; }

        public ContentType SelectedContentType { get; set; }
        private User _CurrentUser;
        public User CurrentUser
        {
            get { return _CurrentUser; }
            set { _CurrentUser = value; }
        }

        /// <summary>
        /// The getter creates an empty list on first read, so Fields never reads as null. Assigning
        /// null just makes the next read create a new empty list. ContentTypes and Views work the
        /// same way.
        /// </summary>
        List<Field> _Fields;
        public List<Field> Fields
        {
            get
            {
                if (_Fields == null) {
                    _Fields = new List<Field>();
                }
                return _Fields;
            }
            set { _Fields = value; }
        }

        List<ContentType> _ContentTypes;
        public List<ContentType> ContentTypes
        {
            get
            {
                if (_ContentTypes == null) {
                    _ContentTypes = new List<ContentType>();
                }
                return _ContentTypes;
            }
            set { _ContentTypes = value; }
        }

        List<ListView> _Views;
        public List<ListView> Views
        {
            get
            {
                if (_Views == null) {
                    _Views = new List<ListView>();
                }
                return _Views;
            }
            set { _Views = value; }
        }

        public List()
        {
        }

        public List(SPList list, string url)
        {
            this.ID = "{" + list.ID.ToString() + "}";
            this.EnableAttachments = list.EnableAttachments;
            this.BaseType = list.BaseType.ToString();
            this.Title = list.Title;
            // MakeFullUrl turns the server-relative parent web URL into an absolute one. Url is
            // therefore the address of the list's web, not of the list itself.
            this.Url = list.ParentWeb.Site.MakeFullUrl(list.ParentWebUrl);
            this.SPVersion = SPFarm.Local.BuildVersion.Major;
            this.UserCanView = list.DoesUserHavePermissions(SPBasePermissions.ViewListItems);
            this.UserCanInsert = list.DoesUserHavePermissions(SPBasePermissions.AddListItems);
            this.UserCanUpdate = list.DoesUserHavePermissions(SPBasePermissions.EditListItems);
            this.UserCanDelete = list.DoesUserHavePermissions(SPBasePermissions.DeleteListItems);
            this.UserCanManage = list.DoesUserHavePermissions(SPBasePermissions.ManagePermissions);
            // The current user's personal regional settings take precedence over the web's. With
            // an SPContext, the context web and its user are used; without one, the list's parent
            // web and its user are used.
            SPRegionalSettings RS = null;
            if (SPContext.Current != null) {
                RS = SPContext.Current.Web.RegionalSettings;
                if ((SPContext.Current.Web.CurrentUser != null) && (SPContext.Current.Web.CurrentUser.RegionalSettings != null)) {
                    RS = SPContext.Current.Web.CurrentUser.RegionalSettings;
                }
            }
            else {
                RS = list.ParentWeb.RegionalSettings;
                // In this branch the user's RegionalSettings replaces the web's even when it is
                // null. In that case the defaults set below are kept.
                if (list.ParentWeb.CurrentUser != null) {
                    RS = list.ParentWeb.CurrentUser.RegionalSettings;
                }
            }
            // These defaults apply when no regional settings were found. Locale stays empty, LCID
            // stays 1033, and CalendarType and HijriAdjustment are left unset.
            this.Locale = "";
            this.LCID = 1033;
            if (RS != null) {
                // The locale ID becomes a .NET culture name; for example, LocaleId 1031 gives
                // Locale "de-DE".
                CultureInfo ci = new CultureInfo((int)RS.LocaleId);
                this.LCID = RS.LocaleId;
                this.Locale = ci.Name;
                CalendarType = Utils.GetCalendarNameById(RS.CalendarType);
                // The Hijri day adjustment is copied only for the Hijri calendar and stays 0
                // otherwise.
                if (RS.CalendarType == (int)BELRELIO.PowerWebForms.CalendarType.Hijri) {
                    this.HijriAdjustment = RS.AdjustHijriDays;
                }
            }
            // Language code and name come from EvalHelper, separately from the regional locale, so
            // LanguageCode and Locale can differ.
            EvalHelper h = new EvalHelper();
            this.LanguageCode = h.LanguageCode();
            this.LanguageName = h.LanguageName();

            // Uses the SPContext user when there is one, otherwise the parent web's user. With
            // neither, CurrentUser stays null and no groups are copied.
            SPUser CurrentUser = null;
            if ((SPContext.Current != null) && (SPContext.Current.Web.CurrentUser != null)) {
                CurrentUser = SPContext.Current.Web.CurrentUser;
            }
            else {
                CurrentUser = list.ParentWeb.CurrentUser;
            }
            if (CurrentUser != null) {
                this.CurrentUser = new User();
                this.CurrentUser.ID = CurrentUser.ID.ToString();
                this.CurrentUser.LoginName = CurrentUser.LoginName;
                this.CurrentUser.FullName = CurrentUser.Name;
                this.CurrentUser.Email = CurrentUser.Email;
                this.CurrentUser.IsSiteAdmin = CurrentUser.IsSiteAdmin;
                // Copies each SharePoint group of the user as an ID/name pair.
                foreach (SPGroup grp in CurrentUser.Groups) {
                    Group tgrp = new Group();
                    tgrp.ID = grp.ID.ToString();
                    tgrp.Name = grp.Name;
                    this.CurrentUser.Groups.Add(tgrp);
                }
            }
        }

        /// <summary>
        /// Fills the three form URLs from the content type and falls back to default paths where
        /// the content type has none. For a list with root folder Tasks, empty URLs give
        /// Lists/Tasks/NewForm.aspx, Lists/Tasks/EditForm.aspx and Lists/Tasks/DispForm.aspx. For a
        /// document library with root folder Docs, they give "", Docs/Forms/EditForm.aspx and
        /// Docs/Forms/DispForm.aspx.
        /// </summary>
        public void FixFormUrls(SPList list, SPContentType ct)
        {
            // Picture libraries get the same library paths as document libraries.
            bool IsDocLib = (list is SPDocumentLibrary || list is SPPictureLibrary);
            string newUrl = ct.NewFormUrl;
            string editUrl = ct.EditFormUrl;
            string dispUrl = ct.DisplayFormUrl;

            if (string.IsNullOrEmpty(newUrl)) {
                if (IsDocLib) {
                    // Libraries get no default new-form path, so NewFormUrl stays "" when the
                    // content type has none.
                    newUrl = "";
                }
                else {
                    newUrl = "Lists/" + list.RootFolder.Name + "/NewForm.aspx";
                }
            }
            if (string.IsNullOrEmpty(editUrl)) {
                if (IsDocLib) {
                    editUrl = list.RootFolder.Name + "/Forms/EditForm.aspx";
                }
                else {
                    editUrl = "Lists/" + list.RootFolder.Name + "/EditForm.aspx";
                }
            }
            if (string.IsNullOrEmpty(dispUrl)) {
                if (IsDocLib) {
                    dispUrl = list.RootFolder.Name + "/Forms/DispForm.aspx";
                }
                else {
                    dispUrl = "Lists/" + list.RootFolder.Name + "/DispForm.aspx";
                }

            }
            // Removes one leading slash so all three paths are relative; for example,
            // /Lists/Tasks/NewForm.aspx becomes Lists/Tasks/NewForm.aspx. Paths without a leading
            // slash are stored unchanged.
            if (newUrl.StartsWith("/")) newUrl = newUrl.Substring(1);
            if (editUrl.StartsWith("/")) editUrl = editUrl.Substring(1);
            if (dispUrl.StartsWith("/")) dispUrl = dispUrl.Substring(1);
            this.NewFormUrl = newUrl;
            this.EditFormUrl = editUrl;
            this.DisplayFormUrl = dispUrl;
        }
    }
}
