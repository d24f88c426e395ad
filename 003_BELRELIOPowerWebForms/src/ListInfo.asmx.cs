/*
 * Exposes SharePoint list metadata as script-callable web service methods that report failure in
 * the result instead of throwing. Each method opens the site and web from the given URL and builds
 * the result objects. On any exception it logs through Utils.Error and returns a null payload with
 * the exception message. GetListInfo delegates to GetListInfoByContentType with empty arguments.
 * That method copies fields, content types, views and form URLs into a List, and optionally checks
 * rights on a second list. GetListsShort reads only basic properties of each list in a web.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Web;
using System.Web.Services;
using Microsoft.SharePoint;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// Describes lists: one list with its fields, content types, views, form URLs and the
    /// current user's rights, or the short list of the lists of a web.
    /// </summary>
    [WebService(Namespace = "http://formsvendor.example/")]
    [WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
    [ToolboxItem(false)]
    [System.Web.Script.Services.ScriptService]
    public class ListInfo : System.Web.Services.WebService
    {
        /// <summary>
        /// Empty content type and configuration arguments select the first content type and leave
        /// the configuration rights unset.
        /// </summary>
        [WebMethod]
        public ListResult GetListInfo(string ListUrl, string ListIdOrName)
        {
            return GetListInfoByContentType(ListUrl, ListIdOrName, "", "", "");
        }

        /// <summary>
        /// The content type is matched by id, en-US name or local name, regardless of case; when none
        /// matches (or none is given) the list's first content type is selected, and the form URLs
        /// are those of the selected one. The rights on the configuration list are filled only
        /// when it is given.
        /// </summary>
        [WebMethod]
        public ListResult GetListInfoByContentType(string ListUrl, string ListDisplayName, string ContentTypeIdOrName, string ConfListUrl, string ConfListName)
        {
            try
            {
                // The site and web are disposed when their blocks end, also when an exception goes
                // to the catch below.
                using (SPSite site = new SPSite(ListUrl))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        SPList spList = Utils.GetList(web, ListDisplayName);
                        List list = new List(spList, ListUrl);
                        foreach (SPField field in spList.Fields)
                        {
                            list.Fields.Add(new Field(field));
                        }

                        // A null argument becomes "", which disables matching so the fallback
                        // below applies. Both sides are lower-cased with the same culture, so
                        // "DOCUMENT" matches a content type named "Document".
                        string wanted = (ContentTypeIdOrName ?? "").ToLower(Utils.CI_US);
                        SPContentType selected = null;
                        foreach (SPContentType ct in spList.ContentTypes)
                        {
                            // Every content type is added whether it matches or not, so the result
                            // keeps the order of spList.ContentTypes.
                            ContentType contentType = new ContentType(ct, spList);
                            list.ContentTypes.Add(contentType);
                            // The null check keeps the first match; a later content type with the
                            // same id or name does not replace it.
                            if (list.SelectedContentType == null && wanted != ""
                                && (contentType.ID.ToLower(Utils.CI_US) == wanted
                                    || contentType.Name.ToLower(Utils.CI_US) == wanted
                                    || contentType.LocalName.ToLower(Utils.CI_US) == wanted))
                            {
                                list.SelectedContentType = contentType;
                                selected = ct;
                            }
                        }
                        // Covers both no argument and no match. A list without content types
                        // leaves both null and skips the form URLs.
                        if (selected == null && list.ContentTypes.Count > 0)
                        {
                            list.SelectedContentType = list.ContentTypes[0];
                            selected = list.ContentTypes[0].SPContentType;
                        }
                        if (selected != null)
                        {
                            list.FixFormUrls(spList, selected);
                        }

                        foreach (SPView view in spList.Views)
                        {
                            // Format "B" wraps the Guid in braces, and upper-casing gives ids like
                            // {0A1B...}.
                            list.Views.Add(new ListView()
                            {
                                ID = view.ID.ToString("B").ToUpper(Utils.CI_US),
                                Name = view.Title,
                                IsDefault = view.DefaultView,
                                Url = view.Url
                            });
                        }

                        // Both the URL and the list name are needed; if either is missing, the two
                        // rights flags stay unset.
                        if (!string.IsNullOrEmpty(ConfListUrl) && !string.IsNullOrEmpty(ConfListName))
                        {
                            using (SPSite confSite = new SPSite(ConfListUrl))
                            {
                                using (SPWeb confWeb = confSite.OpenWeb())
                                {
                                    SPList confList = Utils.GetList(confWeb, ConfListName);
                                    // Rights are checked for the user the request runs as. A
                                    // failure while opening this list discards the whole result
                                    // through the catch.
                                    list.UserCanInsertConfList = confList.DoesUserHavePermissions(SPBasePermissions.AddListItems);
                                    list.UserCanUpdateConfList = confList.DoesUserHavePermissions(SPBasePermissions.EditListItems);
                                }
                            }
                        }

                        return new ListResult()
                        {
                            List = list,
                            ErrorMessage = ""
                        };
                    }
                }
            }
            catch (Exception ex)
            {
                // Callers detect failure by a null List with ErrorMessage set; on success
                // ErrorMessage is "".
                Utils.Error("ListInfo.GetListInfoByContentType: ListUrl=" + ListUrl + ", List=" + ListDisplayName + ", Error=" + ex.Message);
                return new ListResult()
                {
                    List = null,
                    ErrorMessage = ex.Message
                };
            }
        }

        /// <summary>
        /// Id, title, URL and base type of every list of the web, without fields or rights.
        /// </summary>
        [WebMethod]
        public ListCollectionResult GetListsShort(string Url)
        {
            try
            {
                List<List> lists = new List<List>();
                using (SPSite site = new SPSite(Url))
                {
                    using (SPWeb web = site.OpenWeb())
                    {
                        foreach (SPList spList in web.Lists)
                        {
                            // The ID uses the default lower-case Guid format in braces, unlike the
                            // upper-case view ids above. Url is the web's URL for every entry, not
                            // the list's own.
                            lists.Add(new List()
                            {
                                ID = "{" + spList.ID.ToString() + "}",
                                Title = spList.Title,
                                Url = web.Url,
                                BaseType = spList.BaseType.ToString()
                            });
                        }
                    }
                }
                return new ListCollectionResult()
                {
                    Lists = lists.ToArray(),
                    ErrorMessage = ""
                };
            }
            catch (Exception ex)
            {
                // A failure, even after some lists were read, returns no lists at all.
                Utils.Error("ListInfo.GetListsShort: Url=" + Url + ", Error=" + ex.Message);
                return new ListCollectionResult()
                {
                    Lists = null,
                    ErrorMessage = ex.Message
                };
            }
        }
    }
}
