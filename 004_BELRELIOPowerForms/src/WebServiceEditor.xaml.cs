/*
 * Edits a caller-supplied list of web service call definitions: the left grid picks one, its
 * fields are copied into the text boxes, and each edit is written straight back to that object.
 * The SuspendUpdates flag breaks the loop between these two directions, so that filling controls
 * from a query does not fire handlers that write half-filled values back. Test and Execute build a
 * WebServiceRequest from a clone of the selected call and show the result through the Dispatcher,
 * either as raw XML in a dialog or as rows in the test grid. Separate dialogs edit parameter and
 * header strings, show a WSDL document or pick stored credentials. LogEditor shows the application
 * log and clears it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Media;
using System.Windows.Media.Animation;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Lib;
using System.Windows.Data;
using System.Windows.Threading;
using BELRELIO.PowerForms.Controls;
using System.Net;
using System.Xml.Linq;
namespace BELRELIO.PowerForms
{
    // WebServices ----------------------------------
    public partial class WebServiceEditor : UserControl
    {
        /// <summary>
        /// The same list instance the caller passed to Init, so adding, removing or editing entries
        /// here changes the caller's data directly.
        /// </summary>
        public List<WebServiceCall> Queries { get; set; }
        /// <summary>
        /// Counter of running service calls that also drives SuspendUpdates: any positive value
        /// suspends write-back, and zero or a negative value is clamped to 0 and resumes it.
        /// </summary>
        public int ServicesRunning
        {
            get
            {
                return _ServicesRunning;
            }
            set
            {
                _ServicesRunning = value;
                if (_ServicesRunning > 0)
                {
                    SuspendUpdates = true;
                }
                else
                {
                    _ServicesRunning = 0;
                    SuspendUpdates = false;
                }
            }
        }
        int _ServicesRunning;
        /// <summary>
        /// When true, the change handlers skip ApplyValues. ShowValues and ClearValues set it while
        /// they fill the controls, so that programmatic Text changes are not copied into the
        /// selected query.
        /// </summary>
        bool SuspendUpdates = false;
        public WebServiceEditor()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Passed to every request and to the credentials form. It must be set by Init before any
        /// button is used.
        /// </summary>
        FormTemplate FormTemplate;


        /// <summary>
        /// Binds the grid, then calls the selection and SetXML handlers directly so the detail
        /// controls and the XML/parameters panels match the initial selection, or are disabled when
        /// nothing is selected.
        /// </summary>
        public void Init(List<WebServiceCall> queries,FormTemplate template)
        {
            this.Queries = queries;
            this.FormTemplate = template;
            grd_Data.ItemsSource = Queries;
            grd_Data_SelectionChanged(null, null);

            chk_SetXML_Checked(null, null);

        }

        WebServiceCall GetSelectedQuery()
        {
            return grd_Data.SelectedItem as WebServiceCall;
        }


        private void TextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (!SuspendUpdates)
            ApplyValues();
        }

        private void Combo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (!SuspendUpdates)
                ApplyValues();
        }
        void ClearValues()
        {
            SuspendUpdates = true;
            txt_Name.Text = "";
            txt_Url.Text = "";
            txt_MethodName.Text = "";
            txt_XmlNs.Text = "";
            txt_XML.Text = "";
            txt_XPathQuery.Text = "";
            txt_Parameters.Text = "";
            txt_Headers.Text = "";
            txt_Attributes.Text = "";
            txt_AttributeHeaders.Text = "";
            chk_HandleNamespaces.IsChecked = false;
            txt_StoredCredentials.Text = "";
            grd_Test.Columns.Clear();
            grd_Test.ItemsSource = null;
            SuspendUpdates = false;
        }
        void EnableControls(bool enable)
        {
            txt_Name.IsEnabled = enable;
            txt_Url.IsEnabled = enable;
            txt_MethodName.IsEnabled = enable;
            txt_XmlNs.IsEnabled = enable;
            txt_XML.IsEnabled = enable;
            txt_XPathQuery.IsEnabled = enable;
            txt_Parameters.IsEnabled = enable;
            txt_Headers.IsEnabled = enable;
            txt_Attributes.IsEnabled = enable;
            txt_AttributeHeaders.IsEnabled = enable;
            chk_HandleNamespaces.IsEnabled = enable;
            txt_StoredCredentials.IsEnabled = enable;

            bt_Execute.IsEnabled = enable;
            bt_Test.IsEnabled = enable;
            grd_Test.IsEnabled = enable;
            bt_DesignParameters.IsEnabled = enable;

        }
        /// <summary>
        /// Copies every control back into the selected query. It is called on each keystroke, so
        /// the query is always up to date, and it does nothing when no row is selected.
        /// </summary>
        void ApplyValues()
        {
            var query = GetSelectedQuery();
            if (query == null)
                return;
            query.Name = txt_Name.Text;
            query.Url = txt_Url.Text;
            query.MethodName = txt_MethodName.Text;
            query.XPathQuery = txt_XPathQuery.Text;
            query.XmlNs = txt_XmlNs.Text;
            query.XML = txt_XML.Text;
            query.ParametersAsString = txt_Parameters.Text;
            query.HeadersAsString = txt_Headers.Text;
            query.AttributesAsString = txt_Attributes.Text;
            query.AttributeHeadersAsString = txt_AttributeHeaders.Text;
            query.HandleNamespaces = chk_HandleNamespaces.IsChecked.Value;
            query.StoredCredentials = txt_StoredCredentials.Text;
        }

        /// <summary>
        /// Loads the selected query into the controls with write-back suspended. Null fields become
        /// empty strings, and the test grid is reset because its columns belong to the previous
        /// query. With no selection it clears and disables everything instead.
        /// </summary>
        void ShowValues()
        {
            SuspendUpdates = true;
            var query = GetSelectedQuery();

            if (query == null)
            {
                ClearValues();
                EnableControls(false);
                return;
            }
            EnableControls(true);

            txt_Name.Text = query.Name ?? "";
            txt_Url.Text = query.Url ?? "";
            txt_MethodName.Text = query.MethodName ?? "";
            txt_XmlNs.Text = query.XmlNs ?? "";
            txt_XML.Text = query.XML ?? "";
            txt_XPathQuery.Text = query.XPathQuery ?? "";
            txt_Parameters.Text = query.ParametersAsString ?? "";
            txt_Headers.Text = query.HeadersAsString ?? "";
            txt_Attributes.Text = query.AttributesAsString ?? "";
            txt_AttributeHeaders.Text = query.AttributeHeadersAsString ?? "";
            chk_HandleNamespaces.IsChecked = query.HandleNamespaces;
            txt_StoredCredentials.Text = query.StoredCredentials ?? "";
            grd_Test.Columns.Clear();
            grd_Test.ItemsSource = null;
            // The SetXML box is derived rather than stored: a query with non-empty XML shows the
            // XML panel, otherwise the parameters panel. Because the XML is already empty in the
            // unchecked case, the handler's clearing of txt_XML loses nothing.
            chk_SetXML.IsChecked = !string.IsNullOrEmpty(query.XML);
            chk_SetXML_Checked(null, null);

            SuspendUpdates = false;
        }
        /// <summary>
        /// List&lt;T&gt; raises no change notifications, so ItemsSource is reset to make the grid
        /// show the new row. UpdateLayout creates its row before it is selected and scrolled into
        /// view, and ScrollIntoView needs at least one column.
        /// </summary>
        private void bt_NewQuery_Click(object sender, RoutedEventArgs e)
        {
            var q = new WebServiceCall(Queries);
            Queries.Add(q);
            grd_Data.ItemsSource = null;
            grd_Data.ItemsSource = Queries;
            grd_Data.UpdateLayout();
            grd_Data.SelectedItem = q;
            grd_Data.ScrollIntoView(q, grd_Data.Columns[0]);
        }

        /// <summary>
        /// Removes the selected query and rebinds the grid to refresh it, because the list does not
        /// notify the grid of removals.
        /// </summary>
        private void bt_DeleteQuery_Click(object sender, RoutedEventArgs e)
        {
            var query = GetSelectedQuery();
            if (query == null)
                return;
            Queries.Remove(query);
            grd_Data.ItemsSource = null;
            grd_Data.ItemsSource = Queries;
        }

        private void grd_Data_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ShowValues();
        }





        /// <summary>
        /// Sends a clone, so edits made while the call is in flight do not change the request. The
        /// completion handler prefers the inner exception's message, which is usually more specific
        /// than a wrapper's, and marshals display back to the UI thread.
        /// </summary>
        private void bt_Test_Click(object sender, RoutedEventArgs e)
        {
            var query = GetSelectedQuery();
            if (query == null)
                return;

            var req = new WebServiceRequest(query.Clone());
            req.CallCompleted +=
                (s2, e2) =>
                {
                    var msg = req.Response ?? "";
                    if (e2.Error != null)
                    {
                        if (e2.Error.InnerException != null)
                            msg = e2.Error.InnerException.Message;
                        else
                            msg = e2.Error.Message;
                    }
                    Dispatcher.BeginInvoke(()=>ShowResponse(msg));
                };
            req.CallWebService(FormTemplate);
        }

        /// <summary>
        /// Shows the response in an XML viewer. On close, it tries to prefill the XPath and
        /// attribute boxes from the response's shape.
        /// </summary>
        void ShowResponse(string msg)
        {
            var window = new DialogWindow();
            // ReSharper disable once RedundantThisQualifier
            window.FontFamily = this.FontFamily;
            var form = new XMLViewForm();
            form.Init(msg);

            var size = new Size(350, 450);
            var pos = new Point(System.Windows.Application.Current.MainWindow.ActualWidth / 2 - size.Width / 2, System.Windows.Application.Current.MainWindow.ActualHeight / 2 - size.Height / 2);
            window.Init(form, "Web Service Response", pos, size);
            window.DialogClosed += (s, e) =>
            {
                try
                {
                    var parts = new List<string>();
                    var ele = XElement.Parse(msg);
                    parts.Add(ele.Name.LocalName);
                    while (ele.Elements().Count() > 0)
                    {
                        parts.Add(ele.Elements().First().Name.LocalName);
                        ele = ele.Elements().First();
                    }
                    var newq = "";
                    foreach (var part in parts)
                    {
                        newq += "/*[local-name()='" + part + "']";
                    }

                    // Only empty boxes are filled, so existing user input is kept. Setting Text
                    // fires TextChanged, which saves the values into the query that is selected at
                    // that moment.
                    if (txt_XPathQuery.Text == "")
                        txt_XPathQuery.Text = newq;
                    if (txt_Attributes.Text == "" &&
                        ele != null)
                    {
                        foreach (var a in ele.Attributes())
                        {
                            if (txt_Attributes.Text != "")
                                txt_Attributes.Text += ";";
                            txt_Attributes.Text += a.Name;
                        }
                    }


                }
                catch (Exception)
                {
                }
            };
            window.ShowDialog();
        }

        /// <summary>
        /// Needs a URL plus either a method name or a raw XML body. Otherwise there is nothing to
        /// call, and the click is ignored.
        /// </summary>
        private void bt_Execute_Click(object sender, RoutedEventArgs e)
        {
            if (string.IsNullOrEmpty(txt_Url.Text) ||
                (string.IsNullOrEmpty(txt_MethodName.Text) &&
                 string.IsNullOrEmpty(txt_XML.Text)))
                return;
            var query = GetSelectedQuery();
            if (query == null)
                return;

            var req = new WebServiceRequest(query.Clone());
            req.CallCompleted +=
                (s2, e2) =>
                {
                    FillGrid(e2.DataItems);
                };
            req.Load(FormTemplate);
        }

        /// <summary>
        /// Column layout comes from the query that is selected when the callback runs on the UI
        /// thread, which can be a different query from the one that was executed.
        /// </summary>
        private void FillGrid(List<GenericListItem> items)
        {
            try
            {
                Dispatcher.BeginInvoke(() =>
                {
                    grd_Test.Columns.Clear();
                    var ds = DataSourceCreator.ToDataSource(items);
                    var query = GetSelectedQuery();
                    if (query == null)
                        return;
                    // Columns are generated automatically only when the query defines no
                    // attributes. Otherwise one text column is built for each attribute, using its
                    // name as the binding path and its header as the caption.
                    grd_Test.AutoGenerateColumns = query.Attributes.Count() == 0;
                    foreach (var itm in query.GetAttributesFromStrings())
                    {
                        try
                        {
                            var propertyName = itm.Name;
                            var temp = itm.Header;
                            var c = new DataGridTextColumn
                            {
                                Header = temp,
                                Binding = new Binding(propertyName.Length == 0 ? "_empty" : propertyName),
                            };
                            grd_Test.Columns.Add(c);
                        }
                        catch
                        {
                        }
                    }

                    grd_Test.ItemsSource = ds;
                });
            }
            catch
            {
            }

        }

        /// <summary>
        /// Opens the delimited-list designer seeded with the current parameter string and disables
        /// this button once the dialog is opened. OK, Cancel and DialogClosed each re-enable it, so
        /// the button comes back however the dialog ends.
        /// </summary>
        private void bt_DesignParameters_Click(object sender, RoutedEventArgs e)
        {
            var f = new DelimitedParameterListDesigner();
            f.FlowDirection = FlowDirection;
            f.Init(txt_Parameters.Text);
            var window = new DialogWindow();
            // ReSharper disable once RedundantThisQualifier
            window.FontFamily = this.FontFamily;
            var size = new Size(330, 360);
            var pos = new Point(System.Windows.Application.Current.MainWindow.ActualWidth / 2 - size.Width / 2, System.Windows.Application.Current.MainWindow.ActualHeight / 2 - size.Height / 2);

            window.Init(f, "Setup Parameters", pos, size);
            f.OKClicked +=
                (s3, e3) =>
                {
                    window.Close();
                    txt_Parameters.Focus();
                    // Setting Text fires TextChanged, so the designed string is saved into the
                    // selected query by ApplyValues.
                    txt_Parameters.Text = f.DelimitedString;

                    bt_DesignParameters.IsEnabled = true;
                };
            f.CancelClicked +=
                (s3, e3) =>
                {
                    window.Close();
                    bt_DesignParameters.IsEnabled = true;
                };
            window.DialogClosed += (s3, e3) =>
                {
                    bt_DesignParameters.IsEnabled = true; ;
                };
            window.ShowDialog();
            bt_DesignParameters.IsEnabled = false;
        }

        private void chk_HandleNamespaces_Checked(object sender, RoutedEventArgs e)
        {
            if (!SuspendUpdates)
                ApplyValues();
        }



        /// <summary>
        /// Saves first, then toggles between the XML body panel and the parameters panel.
        /// Unchecking clears txt_XML, and the TextChanged that follows saves an empty XML body, so
        /// a query never keeps XML while its parameters panel is shown.
        /// </summary>
        private void chk_SetXML_Checked(object sender, RoutedEventArgs e)
        {
            if (!SuspendUpdates)
                ApplyValues();
            if (chk_SetXML.IsChecked.Value)
            {
                grd_XML.Visibility = Visibility.Visible;
                grd_Parameters.Visibility = Visibility.Collapsed;
            }
            else
            {
                txt_XML.Text = "";
                grd_XML.Visibility = Visibility.Collapsed;
                grd_Parameters.Visibility = Visibility.Visible;
            }
        }

        /// <summary>
        /// Works like the parameter designer, but reads from and writes to the header string and
        /// its own button.
        /// </summary>
        private void bt_DesignHeaders_Click(object sender, RoutedEventArgs e)
        {
            var f = new DelimitedParameterListDesigner();
            f.FlowDirection = FlowDirection;
            f.Init(txt_Headers.Text);
            var window = new DialogWindow();
            // ReSharper disable once RedundantThisQualifier
            window.FontFamily = this.FontFamily;
            var size = new Size(330, 360);
            var pos = new Point(System.Windows.Application.Current.MainWindow.ActualWidth / 2 - size.Width / 2, System.Windows.Application.Current.MainWindow.ActualHeight / 2 - size.Height / 2);
            window.Init(f, "Setup Headers", pos, size);
            f.OKClicked +=
                (s3, e3) =>
                {
                    window.Close();
                    txt_Headers.Focus();
                    txt_Headers.Text = f.DelimitedString;

                    bt_DesignHeaders.IsEnabled = true;
                };
            f.CancelClicked +=
                (s3, e3) =>
                {
                    window.Close();
                    bt_DesignHeaders.IsEnabled = true;
                };
            window.DialogClosed += (s3, e3) =>
            {
                bt_DesignHeaders.IsEnabled = true; ;
            };
            window.ShowDialog();
            bt_DesignHeaders.IsEnabled = false;
        }

        /// <summary>
        /// Requests the service description by appending "?wsdl" to the trimmed URL and downloads
        /// it asynchronously. A download error is shown as an error box, and on success the
        /// document opens in the XML viewer. An empty URL does nothing.
        /// </summary>
        private void bt_DiscoverOperations_Click(object sender, RoutedEventArgs e)
        {
            if (txt_Url.Text != "")
            {
                var wc = new WebClient();
                wc.DownloadStringCompleted +=
                    (s2, e2) =>
                    {
                        if (e2.Error != null)
                        {
                            DialogWindow.ShowErrorMessageBox(e2.Error.Message, "", Localizer.Instance.GetTranslation("Generic_Error"), false);
                            return;
                        }
                        var window = new DialogWindow();
                        // ReSharper disable once RedundantThisQualifier
                        window.FontFamily = this.FontFamily;
                        var form = new XMLViewForm();
                        form.Init(e2.Result);

                        var size = new Size(350, 450);
                        var pos = new Point(System.Windows.Application.Current.MainWindow.ActualWidth / 2 - size.Width / 2, System.Windows.Application.Current.MainWindow.ActualHeight / 2 - size.Height / 2);
                        window.Init(form, "WSDL", pos, size);
                        window.ShowDialog();
                    };
                wc.DownloadStringAsync(new Uri(txt_Url.Text.Trim() + "?wsdl", UriKind.RelativeOrAbsolute));

            }
        }

        /// <summary>
        /// Opens the stored-credentials manager for the template's list URL. Choosing an entry
        /// closes the dialog and writes its name into the credentials box, which saves it to the
        /// selected query through TextChanged.
        /// </summary>
        private void bt_ManageCredentials_Click(object sender, RoutedEventArgs e)
        {
            var f = new ManageCredentialsForm();
            f.FlowDirection = FlowDirection;
            f.Init(FormTemplate.GetListUrl());
            var window = new DialogWindow();
            // ReSharper disable once RedundantThisQualifier
            window.FontFamily = this.FontFamily;
            var size = new Size(330, 360);
            var pos = new Point(System.Windows.Application.Current.MainWindow.ActualWidth / 2 - size.Width / 2, System.Windows.Application.Current.MainWindow.ActualHeight / 2 - size.Height / 2);

            window.Init(f, "Manage Stored Credentials", pos, size);
            f.SelectClicked +=
                (s3, e3) =>
                {
                    window.Close();
                    txt_StoredCredentials.Text = f.SelectedName;

                };
            window.DialogClosed += (s3, e3) =>
            {
            };
            window.ShowDialog();
        }
    }


    /// <summary>
    /// Design-time control that shows the application log and lets it be cleared.
    /// </summary>
    public partial class LogEditor : UserControl
    {
        /// <summary>
        /// Initializes a new instance of a <see cref="LogEditor">application log editor control</see>. 
        /// </summary>
        public LogEditor()
        {
            InitializeComponent();
        }





        /// <summary>
        /// Clears both the text shown here and the log kept by Logger, so the view and the stored
        /// log stay in step.
        /// </summary>
        private void bt_ClearLog_Click(object sender, RoutedEventArgs e)
        {
            txt_Log.Text = "";
            Logger.ClearLog();
        }

        private void chk_EnableLog_Checked(object sender, RoutedEventArgs e)
        {

        }
    }
}
