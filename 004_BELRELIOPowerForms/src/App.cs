using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using BELRELIO.PowerForms.Lib;

namespace BELRELIO.PowerForms
{
    /// <summary>
    /// The designer's application, the entry point the XAP's manifest names. It reads the start
    /// parameters Designer.aspx passes (url, list, confUrl, confList, customizationId, debug,
    /// WebServiceUrl), points the library at the server, loads the toolbox and then opens the
    /// list's form design in a DynamicForm.
    /// </summary>
    public class App : Application
    {
        /// <summary>
        /// Web URL and name of the list that stores the form designs.
        /// </summary>
        public static string ConfigurationListUrl = "";
        public static string ConfigurationListName = "";

        /// <summary>
        /// Size and position of the design area; DynamicForm keeps them inside its bounds.
        /// </summary>
        public static Size DesignerSize = new Size(800, 600);
        public static Point DesignerOffset = new Point(0, 0);

        public static bool SHOW_HELP = true;

        /// <summary>
        /// Lookups and list queries store the list's title instead of its ID.
        /// </summary>
        public static bool SaveListTitles = false;

        /// <summary>
        /// Address of the XAP (the plug-in's Host.Source); relative addresses such as the
        /// toolbox's resolve against it.
        /// </summary>
        public static string Source = "";

        public App()
        {
            Startup += Application_Startup;
        }

        /// <summary>
        /// The start the plug-in gave: creates the application and runs it; Startup's Args are the
        /// command-line arguments.
        /// </summary>
        [STAThread]
        public static void Main()
        {
            new App().Run();
        }

        /// <summary>
        /// Start parameters come as "name=value" arguments; one argument may also hold several,
        /// separated by commas, as in the plug-in's initParams.
        /// </summary>
        private static Dictionary<string, string> ReadStartParameters(string[] args)
        {
            Dictionary<string, string> parameters = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string arg in args)
            {
                foreach (string pair in arg.Split(','))
                {
                    int i = pair.IndexOf('=');
                    if (i > 0)
                        parameters[pair.Substring(0, i).Trim()] = Uri.UnescapeDataString(pair.Substring(i + 1).Trim());
                }
            }
            return parameters;
        }

        private static string GetParameter(Dictionary<string, string> parameters, string name)
        {
            string value;
            return parameters.TryGetValue(name, out value) ? value : "";
        }

        private void Application_Startup(object sender, StartupEventArgs e)
        {
            Dictionary<string, string> parameters = ReadStartParameters(e.Args);
            string url = GetParameter(parameters, "url");
            string list = GetParameter(parameters, "list");

            ConfigurationListUrl = GetParameter(parameters, "confUrl");
            ConfigurationListName = GetParameter(parameters, "confList");
            // Designer.aspx loads the XAP from the configuration site's binaries library.
            Source = ConfigurationListUrl.TrimEnd('/') + "/BELRELIO PowerForms Binaries/BELRELIO.PowerWebForms.Designer.xap";
            LibrarySettings.DEBUG_MODE = GetParameter(parameters, "debug").ToLower() == "true";

            // The web services are under the site named by WebServiceUrl, or else under the list's
            // site. ServerUrl is joined to "/_layouts/...", so it is kept without a trailing slash.
            string serverUrl = GetParameter(parameters, "WebServiceUrl");
            if (string.IsNullOrEmpty(serverUrl))
                serverUrl = url;
            LibrarySettings.ServerUrl = serverUrl.TrimEnd('/');

            // DialogWindow puts its dialogs over the Grid inside the root UserControl. The window
            // is shown first, since the form's log window is centred on it.
            Grid root = new Grid();
            MainWindow = new Window() { Title = "BELRELIO PowerWebForms Designer", Content = new UserControl() { Content = root } };
            MainWindow.Show();
            DynamicForm form = new DynamicForm();
            form.CUSTOMIZATION_ID = GetParameter(parameters, "customizationId");
            root.Children.Add(form);

            // The toolbox's control types must be there before the designer lists them.
            ToolboxLoader.LoadCompleted += (s, e2) =>
            {
                form.Start(url, list, "", "", 0, "", false, false);
            };
            ToolboxLoader.Load();
        }
    }
}
