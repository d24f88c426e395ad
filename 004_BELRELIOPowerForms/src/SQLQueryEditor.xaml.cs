/*
 * A WPF control that edits a list of SQL query definitions shown in grd_Data and runs a test of
 * the query typed in its fields. Selecting a row copies that query into the text boxes through
 * ShowValues. Typing in the text boxes copies every field back through ApplyValues. The
 * SuspendUpdates flag stops fields that are filled by code from being written back. Execute builds
 * a separate query from the text boxes, hands its parameters to a DataLoader, and fills grd_Test
 * on the dispatcher when loading completes. Init must run first, because Queries is null until
 * then.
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
using System.Windows.Threading;
using BELRELIO.PowerForms.Controls;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Lib;

namespace BELRELIO.PowerForms
{
    public partial class SQLQueryEditor : UserControl
    {
        public List<SQLQuery> Queries { get; set; }
        int _ServicesRunning;
        /// <summary>
        /// Any positive count shows the busy indicator and suspends write-back. Zero or a negative
        /// value is stored as 0 and turns both off, so setting -1 leaves ServicesRunning at 0.
        /// </summary>
        public int ServicesRunning
        {
            set
            {
                _ServicesRunning = value;
                if (_ServicesRunning > 0)
                {
                    busyIndicator.IsBusy = true;
                    SuspendUpdates = true;
                }
                else
                {
                    _ServicesRunning = 0;
                    SuspendUpdates = false;
                    busyIndicator.IsBusy = false;
                }
            }
            get { return _ServicesRunning; }
        }
        public SQLQueryEditor()
        {
            InitializeComponent();
        }
        /// <summary>
        /// While true, the text and combo change handlers skip ApplyValues. ClearValues, ShowValues
        /// and the ServicesRunning setter switch it on and off.
        /// </summary>
        bool SuspendUpdates = false;
        FormTemplate FormTemplate = null;
        public void Init(List<SQLQuery> queries, FormTemplate template)
        {
            this.Queries = queries;
            this.FormTemplate = template;
            grd_Data.ItemsSource = Queries;
            // Calling the selection handler with null arguments loads the fields for whatever row
            // is selected. With no selection, the fields are cleared and disabled.
            grd_Data_SelectionChanged(null, null);
        }
        private SQLQuery GetSelectedQuery()
        {
            return grd_Data.SelectedItem as SQLQuery;
        }
        /// <summary>
        /// This runs on every keystroke, and ApplyValues rewrites all five properties, not only the
        /// one that changed.
        /// </summary>
        private void TextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (!SuspendUpdates)
            {
                ApplyValues();
            }
        }
        private void Combo_SelectionChanged(object sender,SelectionChangedEventArgs e)
        {
            if (!SuspendUpdates)
            {
                ApplyValues();
            }
        }
        private void ClearValues()
        {
            // Without the flag, each assignment below would raise TextChanged and write empty
            // strings into the selected query.
            SuspendUpdates = true;
            txt_Name.Text = "";
            txt_Url.Text = "";
            txt_List.Text = "";
            txt_Query.Text = "";
            txt_Parameters.Text = "";
          
                grd_Test.Columns.Clear();
                grd_Test.ItemsSource = null;
          
            SuspendUpdates = false;
        }
        private void EnableControls(bool enable)
        {
            txt_Name.IsEnabled = enable;
            txt_Url.IsEnabled = enable;
            txt_Query.IsEnabled = enable;
            txt_List.IsEnabled = enable;
            txt_Parameters.IsEnabled = enable;
            grd_Test.IsEnabled = enable;
            bt_DesignParameters.IsEnabled = enable;
        }
        private void ApplyValues()
        {
            // With no selected row, the edits are not stored anywhere.
            var q = GetSelectedQuery();
            if (q == null)
                return;
            q.Name = txt_Name.Text;
            q.Url = txt_Url.Text;
            q.ListId = txt_List.Text;
            q.Query = txt_Query.Text;
            q.ParametersAsString = txt_Parameters.Text;
        }
        
        private void ShowValues()
        {
            // The flag is raised before the text boxes are filled so the assignments do not echo
            // back into the query. On the null path, ClearValues lowers the flag again before
            // returning.
            SuspendUpdates = true;
            var q = GetSelectedQuery();
            if (q == null)
            {
                this.ClearValues();
                this.EnableControls(false);
                return;
            }
            this.EnableControls(true);
            // Null properties are shown as empty strings.
            txt_Name.Text = q.Name ?? "";
            txt_Url.Text = q.Url ?? "";
            txt_List.Text = q.ListId ?? "";
            txt_Query.Text = q.Query ?? "";
            txt_Parameters.Text = q.ParametersAsString ?? "";
                // Test results from the previously selected query are discarded.
                grd_Test.Columns.Clear();
                grd_Test.ItemsSource = null;

            SuspendUpdates = false;
        }

        private void bt_NewQuery_Click(object sender, RoutedEventArgs e)
        {
            var q = new SQLQuery(Queries);
            Queries.Add(q);
            // A plain List raises no change notifications, so the grid only shows the added item
            // after ItemsSource is set to null and bound again.
            grd_Data.ItemsSource = null;
            grd_Data.ItemsSource = Queries;
            // Forcing layout creates the new row before it is selected and scrolled into view.
            // ScrollIntoView needs at least one column in grd_Data.
            grd_Data.UpdateLayout();
            grd_Data.SelectedItem = q;
            grd_Data.ScrollIntoView(q, grd_Data.Columns[0]);
           
        }

        private void bt_DeleteQuery_Click(object sender, RoutedEventArgs e)
        {
            var q = GetSelectedQuery();
            if (q == null)
                return;
            Queries.Remove(q);
            // Rebinding drops the current selection, and the selection handler then refreshes the
            // editor fields.
            grd_Data.ItemsSource = null;
            grd_Data.ItemsSource = Queries;
        }

        private void grd_Data_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ShowValues();
            
        }

        private void bt_Execute_Click(object sender, RoutedEventArgs e)
        {
            // Url, list and query text are all required. The parameters field may be empty.
            if (string.IsNullOrEmpty(txt_Url.Text) ||
                string.IsNullOrEmpty(txt_List.Text) ||
                string.IsNullOrEmpty(txt_Query.Text))
                return;
            // A fresh SQLQuery is used, so running the test never touches the entries in Queries.
            var q = new SQLQuery();
            q.Url = txt_Url.Text;
            q.ListId = txt_List.Text;
            q.Query = txt_Query.Text;
            q.ParametersAsString = txt_Parameters.Text;
            var loader = new DataLoader(q.Url, q.ListId);
            // The completion handler is attached before LoadSqlQuery starts. Errors show a
            // localized message box; otherwise the returned items fill the test grid.
            loader.LoadCompleted += (s2, e2) => {
                if (e2.Error != null)
                {
                    DialogWindow.ShowErrorMessageBox(e2.Error.Message, "", BELRELIO.PowerForms.Core.Localizer.Instance.GetTranslation("Generic_Erro"), false);
                }
                else
                {
                    FillGrid(e2.DataItems);
                }
            };
            var list = new List<FieldValue>();
            // Each parameter's name and value is copied into a FieldValue for the array that the
            // loader accepts.
            foreach (var p in q.Parameters)
            {
                var fv = new FieldValue();
                fv.Name = p.Name;
                fv.Value = p.Value;
                list.Add(fv);
            }
            loader.LoadSqlQuery(q.Url, q.ListId, q.Query, list.ToArray());
            
        }
        private void FillGrid(List<GenericListItem> items)
        {
            try
            {
                // BeginInvoke queues the grid update on the control's UI thread, whichever thread
                // raised LoadCompleted.
                this.Dispatcher.BeginInvoke(delegate
                {
                    grd_Test.Columns.Clear();
                    // The loaded items are converted into a data source whose columns the grid can
                    // generate automatically.
                    var eobj = DataSourceCreator.ToDataSource(items);
                
                    var q = this.GetSelectedQuery();
                    grd_Test.AutoGenerateColumns = true;
                   
                    grd_Test.ItemsSource = eobj;

                });
            }
            catch
            {
            }
        }

        private void bt_DesignParameters_Click(object sender, RoutedEventArgs e)
        {
            // The designer starts from the current parameter text. On OK, its delimited string
            // replaces that text, and through TextChanged it also updates the selected query.
            DelimitedParameterListDesigner d = new DelimitedParameterListDesigner();
            d.FlowDirection = this.FlowDirection;
           
               d.Init(txt_Parameters.Text);
  

            DialogWindow dialog = new DialogWindow();
            dialog.FontFamily = this.FontFamily;
            Size s = new Size(330, 360);
            // The dialog is centred on the main window. For a 1000x800 window and a 330x360
            // dialog, the corner is (335, 220).
            Point p = new Point(Application.Current.MainWindow.ActualWidth / 2 - s.Width / 2 , Application.Current.MainWindow.ActualHeight / 2 - s.Height / 2 );
            dialog.Init(d, "Setup Parameters", p, s);
            d.OKClicked += (s3, e3) =>
            {

                dialog.Close();
                txt_Parameters.Focus();
                 txt_Parameters.Text = d.DelimitedString;
                 bt_DesignParameters.IsEnabled = true;
            };

            d.CancelClicked += (s2, e2) =>
            {

                dialog.Close();
                bt_DesignParameters.IsEnabled = true;

            };
            dialog.DialogClosed += (s4, e4) =>
            {

                bt_DesignParameters.IsEnabled = true;
            };
            dialog.ShowDialog(null);
            // The button is disabled after ShowDialog is called. The OK, Cancel and DialogClosed
            // handlers each enable it again.
            bt_DesignParameters.IsEnabled = false;
        }

        /// <summary>
        /// Shows a read-only sample of the XML query format in a dialog with a single OK button.
        /// </summary>
        private void bt_XMLSample_Click(object sender, RoutedEventArgs e)
        {
            DialogWindow dialog = new DialogWindow();
            dialog.FontFamily = this.FontFamily;
            dialog.FontSize = this.FontSize + 1;

            Grid p = new Grid() { FlowDirection = this.FlowDirection };
            // Row 0 takes all the remaining height for the text, and row 1 is a fixed 28 pixels
            // for the button.
            p.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Star) });
            p.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(28, GridUnitType.Pixel) });

            // The bracketed tokens are placeholders for the user to replace with their own values.
            var command = "<Query Type=\"[SP or SQL]\">\n<ConnectionString>\nProvider=SQLOLEDB;Data Source=[SERVER_NAME];Initial Catalog=[DATABASE_NAME];Integrated Security=SSPI;\n</ConnectionString>\n<SQL>\n  P_GET_INVOICES\n</SQL>\n<Parameters>\n  <Parameter Name=\"StartDate\" Type=\"DateTime\" />\n  <Parameter Name=\"FinishDate\" Type=\"DateTime\" />\n  <Parameter Name=\"Status\" Type=\"Text\" />\n  <Parameter Name=\"FromAmount\" Type=\"Number\" />\n  <Parameter Name=\"ToAmount\" Type=\"Number\" />\n</Parameters>\n</Query>";

            TextBox tb = new TextBox() { TextWrapping = TextWrapping.Wrap, AcceptsReturn = true, VerticalScrollBarVisibility = ScrollBarVisibility.Auto , IsReadOnly = true };
            tb.SetValue(Grid.RowProperty, 0);
            tb.Text = command;
            

            Button bt = new Button() { Content = "OK", Width = 80, HorizontalAlignment = System.Windows.HorizontalAlignment.Right, Margin = new Thickness(1) };
            bt.SetValue(Grid.RowProperty, 1);
            bt.Click += (s4, e4) =>
            {
                dialog.Close();
            };
            p.Children.Add(tb);
            p.Children.Add(bt);
            Size s = new Size(350, 450);
            // The same centring applies: a 350x450 dialog in a 1000x800 window starts at (325,
            // 175).
            Point s2 = new Point(Application.Current.MainWindow.ActualWidth / 2 - s.Width / 2, Application.Current.MainWindow.ActualHeight / 2 - s.Height / 2);
            dialog.Init(p, "SQL Script Sample", s2, s);
            dialog.ShowDialog(null);
        }
    }



}
