/*
 * Result and payload classes. Most of them pair a payload, such as a list item, lists, users,
 * content types, attachments, SharePoint files, a form template or license details, with an
 * ErrorMessage string, so the outcome of a call travels as one object. The classes hold only
 * public get/set properties and implicit default constructors, so each is filled property by
 * property. AttachmentsResult is the only one with logic of its own: it creates its list on
 * demand. Attachment and LicenseInfo are payloads nested inside other results rather than results
 * themselves.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;

namespace BELRELIO.PowerWebForms
{
    #region Classes
    /// <summary>
    /// Carries no payload at all; ErrorMessage is its only content.
    /// </summary>
    public class VoidResult
    {
        public string ErrorMessage { get; set; }
    }

    public class StringArrayResult
    {
        public string[] Result { get; set; }
        public string ErrorMessage { get; set; }
    }

    public class BoolResult
    {
        public Boolean Success { get; set; }
        public string ErrorMessage { get; set; }
    }

    public class ListItemResult
    {
        public String Action { get; set; }
        public ListItem ListItem { get; set; }
        public string ErrorMessage { get; set; }
    }

    public class Attachment
    {
        public string Filename { get; set; }
        public string FullPath { get; set; }
        /// <summary>
        /// Size is a long, so byte counts beyond the range of int still fit.
        /// </summary>
        public long Size { get; set; }
    }

    public class AttachmentResult
    {
        public Attachment Attachment { get; set; }
        public string ErrorMessage { get; set; }
    }

    public class AttachmentsResult
    {
        /// <summary>
        /// Backing field for Attachments; it stays null until the getter first runs.
        /// </summary>
        private List<Attachment> _Attachments;
        public List<Attachment> Attachments
        {
            get
            {
                // Replaces a null backing list, including one assigned through the setter, with a
                // new empty list. The getter therefore never returns null, and callers may Add to
                // it directly.
                if (_Attachments == null)
                {
                    _Attachments = new List<Attachment>();
                }
                return _Attachments;
            }
            set { _Attachments = value; }
        }
        public string ErrorMessage { get; set; }
    }

    public class ListItemCollectionResult
    {
        public ListItem[] ListItems { get; set; }
        public string ErrorMessage { get; set; }
        public CompressedResult Compressed { get; set; }
    }

    public class JsonSerializedResult
    {
        public string ErrorMessage { get; set; }
        public String Result { get; set; }
    }

    public class ListResult
    {
        public BELRELIO.PowerWebForms.List List { get; set; }
        public string ErrorMessage { get; set; }
    }

    public class ListCollectionResult
    {
        public BELRELIO.PowerWebForms.List[] Lists { get; set; }
        public string ErrorMessage { get; set; }
    }

    public class PeopleCollectionResult
    {
        public PeopleOrGroup[] PeopleAndGroups { get; set; }
        public string ErrorMessage { get; set; }
        public string Log { get; set; }
 
    }

    public class UserResult
    {
        public User User { get; set; }
        public string ErrorMessage { get; set; }
    }

    public class UserCollectionResult
    {
        public User[] Users { get; set; }
        public string ErrorMessage { get; set; }
    }

    public class ContentTypeCollectionResult
    {
        public ContentType[] ContentTypes { get; set; }
        public string ErrorMessage { get; set; }
    }

    public class ListCustomizationResult
    {
        public ListCustomization Customization { get; set; }
        public string Overrides { get; set; }
        public string ErrorMessage { get; set; }
        public LicenseInfo LicenseInfo { get; set; }
    }

    public class ListCustomizationCollectionResult
    {
        public ListCustomization[] Customizations { get; set; }
        public string ErrorMessage { get; set; }
    }

    /// <summary>
    /// Nested inside ListCustomizationResult. FormTemplateResult carries a trial flag and an expiry
    /// date as its own two flat properties instead.
    /// </summary>
    public class LicenseInfo
    {
        public DateTime ExpirationDate { get; set; }
        public bool IsTrial { get; set; }
        public string ValidationError { get; set; }
    }

    public class SharepointFilesResult
    {
        public SharepointFile[] Files { get; set; }
        public string ErrorMessage { get; set; }
    }

    public class SharepointFileResult
    {
        public SharepointFile File { get; set; }
        public string ErrorMessage { get; set; }
    }

    public class FormTemplateResult
    {
        public FormTemplate Template { get; set; }
        public string ErrorMessage { get; set; }
        public List MossList { get; set; }
        public string JSON { get; set; }
        /// <summary>
        /// These two match the IsTrial and ExpirationDate fields of LicenseInfo in type, but sit
        /// directly on this result rather than in a nested object.
        /// </summary>
        public bool LicenseIsTrial { get; set; }
        public DateTime LicenseExpires { get; set; }
    }
    #endregion
}
