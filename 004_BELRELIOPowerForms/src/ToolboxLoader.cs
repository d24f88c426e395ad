/*
 * Downloads the toolbox XML and turns each Control element into a GenericControl in the shared
 * static Controls list, then raises LoadCompleted. The lookup methods search that list by name,
 * ignoring case, so they find nothing until a load has succeeded.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Linq;
using System.Net;
using System.Xml.Linq;
using BELRELIO.PowerForms.Lib;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Core.ControlConfiguration;

namespace BELRELIO.PowerForms
{
    public class ToolboxLoader
    {
        public static List<GenericControl> Controls = new List<GenericControl>();

        public static event EventHandler LoadCompleted;

        public static void Load()
        {
            // The random query value makes every request a distinct URL, so a cached copy is not
            // reused. In debug mode the file comes from the web services address instead of a path
            // relative to App.Source.
            Uri u = new Uri("Toolbox.xml?x=" + Guid.NewGuid().ToString(), UriKind.Relative);

            if(LibrarySettings.DEBUG_MODE)
                u = new Uri(LibrarySettings.WebServicesUrl + "/xap/Toolbox.xml?x=" + Guid.NewGuid().ToString(), UriKind.Absolute);

            WebClient web = new WebClient();
            web.BaseAddress = App.Source;
            web.DownloadStringCompleted += new DownloadStringCompletedEventHandler(client_DownloadStringCompleted);
            web.DownloadStringAsync(u);
        }

        /// <summary>
        /// On a download error the list keeps its previous contents, yet LoadCompleted still fires,
        /// so the event alone does not show success. Malformed XML throws from Parse, and the event
        /// is not raised.
        /// </summary>
        static void client_DownloadStringCompleted(object sender, DownloadStringCompletedEventArgs e)
        {
            if (e.Error == null)
            {
                Controls.Clear();

                XDocument xd = XDocument.Parse(e.Result);

                IEnumerable<XElement> controls = xd.Root.Elements("Control");
                GenericControl g;

                foreach (XElement xe in controls)
                {
                    g = new GenericControl();
                    g.Init(xe);

                    Controls.Add(g);
                }
            }

            OnLoadCompleted();
        }

        /// <summary>
        /// Returns a freshly built bag for the first name match, or null when the type is null or
        /// unknown.
        /// </summary>
        public static ConfigurationBag GetPropBag(string controlType)
        {
            if (controlType == null)
                return null;

            foreach (GenericControl c in Controls)
            {
                if (c.Name.ToLower(Localizer.CI_US) == controlType.ToLower(Localizer.CI_US))
                    return c.PropertyBag;
            }

            return null;
        }

        /// <summary>
        /// Raised with a null sender and null arguments.
        /// </summary>
        static void OnLoadCompleted()
        {
            if (LoadCompleted != null)
                LoadCompleted(null, null);
        }

        /// <summary>
        /// Returns a sorted copy of the names, so sorting or editing the result leaves Controls
        /// untouched.
        /// </summary>
        public static string[] GetControlTypeNames()
        {
            List<string> names = new List<string>();

            lock (Controls)
            {
                for (int i = 0; i < Controls.Count; i++)
                    names.Add(Controls[i].Name);
            }

            names.Sort();
            return names.ToArray();
        }

        /// <summary>
        /// Returns the first case-insensitive name match, or null when none matches.
        /// </summary>
        public static GenericControl GetControlType(string name)
        {
            return Controls.FirstOrDefault((a) => { return a.Name.ToLower(Localizer.CI_US) == name.ToLower(Localizer.CI_US); });
        }
    }
}
