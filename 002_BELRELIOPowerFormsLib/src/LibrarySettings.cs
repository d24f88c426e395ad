/*
 * Holds process-wide static settings: license state, debug switches, the server base address and
 * the URLs the library calls. Every URL is rebuilt from ServerUrl on each read, so ServerUrl must
 * be set before any request URL is taken. Controller URLs build on ServerControllerUrl, which
 * carries an encrypted application version. Each action URL then appends its own Action parameter
 * and a fresh GUID.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;
using System.Windows.Browser;
using System.Reflection;
using System.Windows.Controls.Primitives;
using System.Windows.Resources;
using BELRELIO.PowerForms.Lib;
using BELRELIO.PowerForms.Core;

namespace BELRELIO.PowerForms.Lib
{    
    public class LibrarySettings
    {
        public static bool LicenseIsTrial = true;
        public static DateTime? LicenseExpirationDate = null;

        public static string SharePointVersion = "";

        public static bool DEBUG_MODE = false;
        public static string ControllerResponsePrefix = "{BELRELIO_POWERFORMS_RESULT}";

        /// <summary>
        /// Used only as the key for encrypting the version string in ServerControllerUrl.
        /// </summary>
        public static string VersionEncryptionKey = "VERSION_ENCRYPTION_KEY__";

        private static Version _ApplicationVersion = null;
        /// <summary>
        /// Read once from the executing assembly's full name and then cached in a static field.
        /// Later reads return the same Version, for example 1.2.3.4.
        /// </summary>
        public static Version ApplicationVersion
        {
            get
            {
                if (_ApplicationVersion == null)
                {
                    Assembly a = Assembly.GetExecutingAssembly();
                    AssemblyName n = new AssemblyName(a.FullName);

                    _ApplicationVersion = n.Version;
                }

                return _ApplicationVersion;
            }
        }
        private static string _ServerUrl = "";
        /// <summary>
        /// Base for every server URL in this class. Its default is an empty string, in which case
        /// the derived URLs start with the bare path.
        /// </summary>
        public static string ServerUrl
        {
            get
            {
                return _ServerUrl;
            }
            set
            {
                _ServerUrl = value;
            }
        }

        public static string _WebServicesUrl_DEBUG = "http://devhost.example:1111";
        /// <summary>
        /// When DEBUG_MODE is true, the fixed debug host is returned and ServerUrl is ignored.
        /// Otherwise the result is ServerUrl with the PowerWebForms layouts path appended.
        /// </summary>
        public static string WebServicesUrl
        {
            get
            {
                if (DEBUG_MODE)
                {
                    return _WebServicesUrl_DEBUG;
                }

                return ServerUrl + "/_layouts/BELRELIO/PowerWebForms";
            }
        }

        public static string ServerControllerUrl
        {
            get
            {
                //parameterised [version] param added to guarantee that the controller version and the current xap version will be always aligned  
                string appVersion = ApplicationVersion.ToString();
                // The encrypted version is URL-encoded so it fits inside the query string. The
                // result already holds a "?v=" parameter, which lets the properties below append
                // "&Action=..." directly.
                return ServerUrl + "/_layouts/BELRELIO/BELRELIOPowerFormsController.aspx?v=" + HttpUtility.UrlEncode(Utils.Encrypt(appVersion, VersionEncryptionKey));
            }
        }

        public static string ServerController_FullUserInfoURL
        {
            get
            {
                // A new GUID is generated on every read, so no two returned URLs are equal.
                return ServerControllerUrl + "&Action=GetFullUserInfo&rnd=" + Guid.NewGuid().ToString();
            }
        }

        public static string ServerController_LicenseUrl
        {
            get
            {
                return ServerControllerUrl + "&Action=GetLicenceInfo&rnd=" + Guid.NewGuid().ToString();   
            }
        }

        public static string ServerController_FieldValueLoaderUrl
        {
            get
            {
                return ServerControllerUrl + "&Action=GetFieldValues&rnd=" + Guid.NewGuid().ToString();
            }
        }

        public static string ServerController_ListPermissionsURL(string listUrl, string listId)
        {
            // The arguments are concatenated as given between the fixed parameter names, followed
            // by a new rnd GUID.
            return ServerControllerUrl + "&Action=GetUserRights&listWebURL=" + listUrl + "&list_Id=" + listId + "&rnd=" + Guid.NewGuid().ToString();
        }

        public static string ServerController_RenameDocLibItemURL(string listUrl, string listId, string ItemID, string NewName)
        {
            return ServerControllerUrl + "&Action=RenameDocLibItem&listWebURL=" + listUrl + "&list_Id=" + listId + "&ItemID=" + ItemID + "&NewItemName=" + NewName + "&rnd=" + Guid.NewGuid().ToString();
        }

        public static string ServerController_PrintURL_WithTransformation(string TemplatePath)
        {
            return ServerControllerUrl + "&Action=GetPrintableOutput&Template=" + TemplatePath + "&rnd=" + Guid.NewGuid().ToString();
        }

        public static string ServerController_OutputDataURL()
        {
            return ServerControllerUrl + "&Action=WriteOutput&rnd=" + Guid.NewGuid().ToString();
        }

        public static string ServerHelpUrl
        {
            get
            {
                return ServerUrl + "/_layouts/BELRELIO/BELRELIO.PowerForms.Help.htm";
            }
        }

        /// <summary>
        /// Reads the "_log" value through Utils.RequestValue. A null or empty value gives false.
        /// Otherwise the value is lower-cased with Localizer.CI_US before comparing: "YES" or "Yes"
        /// gives true, while "no" or "1" gives false.
        /// </summary>
        public static bool LogMode
        {
            get
            {
                string dictionary_value = Utils.RequestValue("_log");
                if (string.IsNullOrEmpty(dictionary_value))
                {
                    return false;
                }

                return dictionary_value.ToLower(Localizer.CI_US) == "yes";
            }
        }
    }
}
