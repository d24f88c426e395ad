/*
 * Edits a caller-supplied collection of list queries: a grid picks one query, and the detail
 * controls mirror that query and write every edit straight back into it through ApplyValues.
 * Showing a query fills the controls, then asynchronously loads the lists at its URL, then the
 * chosen list's views and fields, and restores the saved view and sort choices into those combos.
 * A counter of running service calls drives the busy indicator and the SuspendUpdates flag.
 * Together they keep programmatic control changes from being copied back into the query while
 * loading. Buttons open modal designers for criteria, attributes, headers, summary and group-by
 * fields, and Execute runs the query into a test grid.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Lib;
using BELRELIO.PowerForms.Lib.WSListInfo;
using List = BELRELIO.PowerForms.Lib.WSListInfo.List;
using ListView = BELRELIO.PowerForms.Lib.WSListInfo.ListView;
using BELRELIO.PowerForms.Controls;

namespace BELRELIO.PowerForms
{
    public partial class ListQueriesEditor : UserControl
    {
        public ListQueriesEditor()
        {
            // Required to initialize variables
            InitializeComponent();
        }

        /// <summary>
        /// The collection being edited; it is bound directly to grd_Data, so adding or removing
        /// items needs the grid to be rebound.
        /// </summary>
        public List<ListQuery> Queries
        { get; set; }

        /// <summary>
        /// Metadata of the list chosen in cmb_List, set only when its info has loaded; the designer
        /// buttons need its Fields and do nothing or show an error while it is null.
        /// </summary>
        private BELRELIO.PowerForms.Lib.WSListInfo.List SelectedList;
        /// <summary>
        /// While true, change handlers skip ApplyValues, so filling controls from a query cannot
        /// overwrite that query with half-filled values.
        /// </summary>
        private bool SuspendUpdates;

        /// <summary>
        /// Number of asynchronous service calls still pending; the property setter below keeps it
        /// from going negative.
        /// </summary>
        private int _ServicesRunning = 0;
        /// <summary>
        /// Raising the count above zero turns on the busy indicator and suspends updates. Dropping
        /// it to zero or below clamps it to 0 and releases both, so an extra decrement cannot leave
        /// a negative count that needs several increments to become busy again.
        /// </summary>
        public int ServicesRunning
        {
            get { return _ServicesRunning; }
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
        }

        /// <summary>
        /// Source of the list URL used when a query's URL is the "{url}" placeholder; it is also
        /// passed to the query loader on Execute.
        /// </summary>
        private FormTemplate FormTemplate;

        /// <summary>
        /// Must be called before use, since the URL placeholder and Execute read FormTemplate.
        /// Calling the selection handler with nulls forces the detail pane to show the current
        /// selection, or to clear and disable itself when nothing is selected.
        /// </summary>
        public void Init(List<ListQuery> queries, FormTemplate template)
        {
            FormTemplate = template;
            Queries = queries;
            grd_Data.ItemsSource = Queries;
            
            grd_Data_SelectionChanged(null, null);
        }

        private ListQuery GetSelectedQuery()
        {
            return grd_Data.SelectedItem as ListQuery;
        }

        private void bt_LoadLists_Click(object sender, RoutedEventArgs e)
        {
            LoadLists();
        }

        private void TextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (!SuspendUpdates)
            {
                ApplyValues();
            }
        }

        /// <summary>
        /// Any combo change is written back unless loading is in progress. A new list choice also
        /// reloads views and fields, which clears the view and sort combos until the reload
        /// finishes.
        /// </summary>
        private void Combo_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (!SuspendUpdates)
            {
                ApplyValues();
            }
            if (sender == cmb_List)
            {
                LoadSelectedList();
            }
        }

        /// <summary>
        /// Fills cmb_List from the site at txt_Url and reselects the list the current query refers
        /// to. The dependent combos are emptied first, and updates stay suspended until the call
        /// completes.
        /// </summary>
        private void LoadLists()
        {
            SuspendUpdates = true;
            cmb_List.ItemsSource = null;
            cmb_View.ItemsSource = null;
            cmb_Sort.ItemsSource = null;

            ListInfoLoader loader = new ListInfoLoader();
            loader.ListCollectionLoadingCompleted += (s, e) =>
            {
                // On failure the counter is still decremented so the busy state can end; cmb_List
                // stays empty.
                if (e.Error != null)
                {
                    ServicesRunning--;
                    DialogWindow.ShowErrorMessageBox(e.Error.Message, "", "Error Occurred");
                    return;
                }

                ListQuery sel = GetSelectedQuery();
                List<ComboItem> items = new List<ComboItem>();
                ComboItem selEntity = null;
                foreach (List list in e.Lists)
                {
                    ComboItem ci = new ComboItem { Id = list.ID, Name = list.Title };
                    items.Add(ci);

                    // ListId may hold either a list ID or a title, depending on App.SaveListTitles
                    // when it was saved, so both are compared case-insensitively. If several lists
                    // match, the last one wins.
                    if (sel != null && !String.IsNullOrEmpty(sel.ListId))
                    {
                        if (ci.Id.ToLower(Localizer.CI_US) == sel.ListId.ToLower(Localizer.CI_US)
                            ||
                            ci.Name.ToLower(Localizer.CI_US) == sel.ListId.ToLower(Localizer.CI_US))
                        {
                            selEntity = ci;
                        }
                    }
                }

                cmb_List.DisplayMemberPath = "Name";
                cmb_List.ItemsSource = items;

                if (selEntity != null)
                {
                    // Setting the selection raises the combo's selection change; through
                    // Combo_SelectionChanged this starts LoadSelectedList. Because the counter is
                    // decremented only afterwards, it goes from 1 to 2 and back to 1 rather than
                    // to 0, so updates stay suspended without a gap.
                    cmb_List.SelectedItem = selEntity;
                }
                ServicesRunning--;
            };

            if (!String.IsNullOrEmpty(txt_Url.Text))
            {
                ServicesRunning++;
                string url = txt_Url.Text;
                // "{url}" in any letter case stands for the form template's own list URL.
                if (url.ToLower(Localizer.CI_US) == "{url}")
                {
                    url = FormTemplate.MossList.Url;
                }
                loader.LoadLists(url);
            }            
            else
            {
                // With no URL nothing is loaded, so the suspension set at the top is undone here
                // unless other calls are still running.
                SuspendUpdates = ServicesRunning > 0;
                busyIndicator.IsBusy = SuspendUpdates;
            }
        }

        /// <summary>
        /// Loads views and fields of the selected list into cmb_View and cmb_Sort, then restores
        /// the current query's view and sort settings. Clearing SelectedList first keeps the
        /// designers from using the previous list's fields while loading.
        /// </summary>
        private void LoadSelectedList()
        {
            SelectedList = null;
            cmb_View.ItemsSource = null;
            cmb_Sort.ItemsSource = null;
            if (this.cmb_List.SelectedItem == null) return;

            ComboItem ci = this.cmb_List.SelectedItem as ComboItem;
            ListInfoLoader loader = new ListInfoLoader();
            loader.ListInfoLoadingCompleted += (s, e) =>
            {
                if (e.Error != null)
                {
                    ServicesRunning--;
                    DialogWindow.ShowErrorMessageBox(e.Error.Message, "", Localizer.Instance.GetTranslation("Generic_Error"));
                    return;
                }
                SelectedList = e.List;
                List<ComboItem> items = new List<ComboItem>();
                // A leading "-" entry with an empty Id gives a "no view" choice; it is also the
                // fallback selection when the saved ViewId is not found.
                items.Add(new ComboItem { Id = "", Name = "-" });

                foreach (ListView view in SelectedList.Views)
                {
                    items.Add(new ComboItem { Id = view.ID, Name = view.Name });
                }

                cmb_View.DisplayMemberPath = "Name";
                cmb_View.ItemsSource = items;


                ListQuery sel = GetSelectedQuery();  

                if (sel != null)
                    Utils.SetComboValue(cmb_View, sel.ViewId, true);

                if (cmb_View.SelectedItem == null)
                {
                    cmb_View.SelectedIndex = 0;
                }
                
                List<string> fields = new List<string>();
                foreach (BELRELIO.PowerForms.Lib.WSListInfo.Field field in SelectedList.Fields)
                {
                    fields.Add(field.Name);
                }
                // Field names are sorted alphabetically so the sort combo lists them in order;
                // cmb_Sort gets the same "-" entry first.
                fields.Sort();

                List<ComboItem> fieldItems = new List<ComboItem>();
                fieldItems.Add(new ComboItem { Id = "", Name = "-" });

                foreach (string field in fields)
                {
                    fieldItems.Add(new ComboItem { Id = field, Name = field });
                }

                cmb_Sort.DisplayMemberPath = "Name";
                cmb_Sort.ItemsSource = fieldItems;
                
                if (sel != null)
                {
                    txt_MultiSort.Text = sel.SortField ?? "";
                    // A SortField without ";" is a single sort. It is rebuilt into the multi-sort
                    // text notation and then parsed back into cmb_Sort and chk_SortAscending. For
                    // example "Title" with SortAscending false becomes "Title-", which selects
                    // Title with ascending unchecked.
                    if (txt_MultiSort.Text.IndexOf(";") < 0)
                    {
                        if (!sel.SortAscending) txt_MultiSort.Text += "-";
                        chk_MultiSort.IsChecked = false;
                        HandleMultiSort(true);
                    }
                    else
                    {
                        // A value like "Title;Created-" holds several sorts, so multi-sort mode is
                        // shown and the text is kept as stored.
                        chk_MultiSort.IsChecked = true;
                        HandleMultiSort(false);
                    }
                }

                // ApplyValues runs only if this was the last pending call. Only then does the
                // setter clear SuspendUpdates and let the loaded selections be written back.
                ServicesRunning--;
                ApplyValues();
            };

            ServicesRunning++;
            string url = txt_Url.Text;
            if (url.ToLower(Localizer.CI_US) == "{url}")
            {
                url = FormTemplate.MossList.Url;
            }
            loader.LoadListInfo(url, ci.Id);
        }

        /// <summary>
        /// Copies all detail controls into the selected query. It does nothing while updates are
        /// suspended or when no query is selected.
        /// </summary>
        private void ApplyValues()
        {
            if (SuspendUpdates) return;
            ListQuery sel = GetSelectedQuery();
            if (sel == null) return;

            sel.Name = txt_Name.Text;
            string url = txt_Url.Text ?? "";
            if (url.EndsWith("/"))
            {
                url = url.Remove(url.Length - 1);
            }
            sel.Url = url;

            // Empty or non-numeric text such as "abc" leaves MaxRows at 0.
            sel.MaxRows = 0;
            if (!String.IsNullOrEmpty(txt_MaxRows.Text))
            {
                int max = 0;
                if (Int32.TryParse(txt_MaxRows.Text, out max))
                {
                    sel.MaxRows = max;
                }
            }


            // With no list selected, ListId becomes empty but Entity keeps its previous value.
            // Otherwise Entity always gets the title, and ListId gets the title or the ID
            // according to App.SaveListTitles.
            sel.ListId = "";
            if (cmb_List.SelectedItem != null)
            {
                ComboItem ci = cmb_List.SelectedItem as ComboItem;
                sel.Entity = ci.Name;
                if (App.SaveListTitles)
                {
                    sel.ListId = ci.Name;
                }
                else
                {
                    sel.ListId = ci.Id;
                }
            }

            sel.ViewId = Utils.GetComboValue(cmb_View);
            sel.CriteriaAsString = txt_Criteria.Text;

            // Aggregated and plain column modes are exclusive. The mode not in use has its fields
            // stored as empty, and aggregated mode forces FieldsAsValues off and locks the
            // checkbox.
            if (chk_Aggregated.IsChecked.Value)
            {
                sel.AttributesAsString = "";
                sel.SummaryFieldsAsString = txt_SummaryFields.Text;
                sel.GroupByFieldsAsString = txt_GroupByFields.Text;
                chk_FieldsAsValues.IsEnabled = false;  
                chk_FieldsAsValues.IsChecked = false;
            }
            else
            {
                sel.AttributesAsString = txt_Attributes.Text;
                sel.SummaryFieldsAsString = "";
                sel.GroupByFieldsAsString = "";
                chk_FieldsAsValues.IsEnabled = true;                
            }
            sel.AttributeHeadersAsString = txt_AttributeHeaders.Text;

            // SortAscending is stored from the checkbox even in multi-sort mode, where direction
            // is instead encoded as a trailing "-" per field in the text.
            sel.SortAscending = chk_SortAscending.IsChecked.Value;
            if (chk_MultiSort.IsChecked.Value)
            {
                sel.SortField = txt_MultiSort.Text;
            }
            else
            {
                sel.SortField = Utils.GetComboValue(cmb_Sort);
            }
            sel.FieldsAsValues = chk_FieldsAsValues.IsChecked.Value;
        }
        
        /// <summary>
        /// Resets every detail control to empty under suspension, so none of the resulting change
        /// events write into a query.
        /// </summary>
        private void ClearValues()
        {
            SuspendUpdates = true;
            txt_Name.Text = "";
            txt_Url.Text = "";
            txt_MaxRows.Text = "0";
            txt_Criteria.Text = "";
            lbl_Criteria.Text = "";
            txt_Attributes.Text = "";
            txt_GroupByFields.Text = "";
            txt_SummaryFields.Text = "";
            txt_AttributeHeaders.Text = "";
            cmb_List.ItemsSource = null;
            cmb_List.SelectedItem = null;
            cmb_View.ItemsSource = null;
            cmb_View.SelectedItem = null;
            cmb_Sort.ItemsSource = null;
            cmb_Sort.SelectedItem = null;
            grd_Test.Columns.Clear();
            grd_Test.ItemsSource = null;
            chk_FieldsAsValues.IsChecked = false;
            chk_MultiSort.IsChecked = false;
            txt_MultiSort.Text = "";
            SuspendUpdates = false;
        }

        private void EnableControls(bool enable)
        {
            bt_DesignLookupCriteria.IsEnabled = enable; 
            bt_Execute.IsEnabled = enable;
            bt_LoadLists.IsEnabled = enable;
            txt_Name.IsEnabled = enable;
            txt_Url.IsEnabled = enable;
            txt_MaxRows.IsEnabled = enable;
            txt_Criteria.IsEnabled = enable;
            txt_Attributes.IsEnabled = enable;
            txt_GroupByFields.IsEnabled = enable;
            txt_SummaryFields.IsEnabled = enable;
            txt_AttributeHeaders.IsEnabled = enable;
            cmb_List.IsEnabled = enable;
            cmb_View.IsEnabled = enable;
            cmb_Sort.IsEnabled = enable;
            grd_Test.IsEnabled = enable;
            bt_SetupAttributes.IsEnabled = enable;
            bt_SetupAttributeHeaders.IsEnabled = enable;
            chk_FieldsAsValues.IsEnabled = enable;
            chk_MultiSort.IsEnabled = enable;
            txt_MultiSort.IsEnabled = enable;            
        }

        /// <summary>
        /// Fills the detail pane from the selected query. Suspension and busy state set here are
        /// released either by LoadLists' synchronous branch or later by the counter, once the lists
        /// and list info have loaded.
        /// </summary>
        private void ShowValues()
        {
            SuspendUpdates = true;
            busyIndicator.IsBusy = true;
            ListQuery sel = GetSelectedQuery();
            // No selection means an empty, disabled pane; the busy flag is cleared by hand because
            // no service call will do it.
            if (sel == null)
            {
                ClearValues();
                EnableControls(false);
                busyIndicator.IsBusy = false;
                return;
            }
            EnableControls(true);
            txt_Name.Text = sel.Name ?? "";
            txt_Url.Text = sel.Url ?? "";
            txt_MaxRows.Text = sel.MaxRows.ToString();
            txt_Criteria.Text = sel.CriteriaAsString ?? "";
            FixCriteriaLabel();            
            txt_Attributes.Text = sel.AttributesAsString ?? "";
            txt_GroupByFields.Text = sel.GroupByFieldsAsString ?? "";
            txt_SummaryFields.Text = sel.SummaryFieldsAsString ?? "";
            // Aggregated mode is not stored separately; it is inferred from a non-empty summary
            // field list.
            chk_Aggregated.IsChecked = !String.IsNullOrEmpty(txt_SummaryFields.Text);
            txt_AttributeHeaders.Text = sel.AttributeHeadersAsString ?? "";
            chk_SortAscending.IsChecked = sel.SortAscending;
            chk_FieldsAsValues.IsChecked = sel.FieldsAsValues;
          
            LoadLists();

            grd_Test.Columns.Clear();
            grd_Test.ItemsSource = null;
             
            // Applies the panel visibility for the aggregated state just set, since setting
            // IsChecked in code is not relied on to do it here.
            chk_Aggregated_Checked(null, null);

            txt_Name.Focus();

            // Shows the criteria as the read-only label rather than the raw text box.
            txt_Criteria_LostFocus(null, null);
        }

        /// <summary>
        /// ListQuery is built with the collection it will join. List&lt;T&gt; raises no change
        /// notifications, so the grid is rebound, and its layout is forced so the new row exists
        /// before it is selected and scrolled into view.
        /// </summary>
        private void bt_NewQuery_Click(object sender, RoutedEventArgs e)
        {
            ListQuery query = new ListQuery(Queries);
            Queries.Add(query);
            grd_Data.ItemsSource = null;
            grd_Data.ItemsSource = Queries;
            grd_Data.UpdateLayout();
            grd_Data.SelectedItem = query;
            grd_Data.ScrollIntoView(query, grd_Data.Columns[0]);          
        }

        /// <summary>
        /// Rebinding the grid is needed because List&lt;T&gt; does not notify it of the removal.
        /// </summary>
        private void bt_DeleteQuery_Click(object sender, RoutedEventArgs e)
        {
            ListQuery sel = GetSelectedQuery();
            if (sel == null) return;

            Queries.Remove(sel);
            grd_Data.ItemsSource = null;
            grd_Data.ItemsSource = Queries;
        }

        private void grd_Data_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ShowValues();
        }

        private void bt_Execute_Click(object sender, RoutedEventArgs e)
        {
            LoadDetailGrid();
        }

        /// <summary>
        /// Runs the selected query and shows its rows in grd_Test. It does nothing until the query
        /// has both a URL and a list.
        /// </summary>
        public void LoadDetailGrid()
        {
            ListQuery query = GetSelectedQuery();
            if (query == null) return;
            if (String.IsNullOrEmpty(query.Url) || String.IsNullOrEmpty(query.ListId))
            {
                return;
            }

            // Running without criteria uses a clone, so clearing its Criteria leaves the stored
            // query untouched.
            if (chk_ExecuteNoCriteria.IsChecked.Value)
            {
                query = query.Clone();
                query.Criteria.Clear();
            }
            ListQueryLoader loader = new ListQueryLoader(query);
            loader.LoadCompleted += (s, e) =>
            {
                FillGrid(e.DataItems);
            };

            loader.Load(FormTemplate);
            
        }

        /// <summary>
        /// Prepares returned rows for binding and builds grd_Test's columns from the query's field
        /// lists, or auto-generates them when none apply.
        /// </summary>
        private void FillGrid(List<GenericListItem> items)
        {
            ListQuery query = GetSelectedQuery();
            if (query == null) return;

            foreach (var item in items)
            {
                // Values is snapshotted before SetValue adds entries, so the collection is not
                // changed while being enumerated. Each name with "$" gets a copy under the "__"
                // form, e.g. "a$b" becomes "a__b", which matches the column binding rewrite below.
                // The original name is kept.
                var nativeValues = item.Values.ToArray();
                foreach (var value in nativeValues)
                {
                    if (value.Name.Contains("$"))
                    {
                        var newName = value.Name.Replace("$", "__");
                        item.SetValue(newName, value.Value);
                    } 
                }
            }
            
            var datasource = DataSourceCreator.ToDataSource(items);
            // Column and data updates are posted to the grid's dispatcher so they run on its UI
            // thread.
            grd_Test.Dispatcher.BeginInvoke(() =>
            {
                List<string> columns = new List<string>();
                // In FieldsAsValues mode no explicit columns are built, so the grid auto-generates
                // them.
                if (!chk_FieldsAsValues.IsChecked.Value)
                {
                    if (chk_Aggregated.IsChecked.Value)
                    {
                        columns.AddRange(txt_GroupByFields.Text.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries));
                        columns.AddRange(txt_SummaryFields.Text.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries));
                    }
                    else
                    {
                        columns.AddRange(txt_Attributes.Text.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries));
                    }
                }

                if (columns.Count > 0)
                {
                    grd_Test.Columns.Clear();
                    grd_Test.AutoGenerateColumns = false;
                    for (int i = 0; i < columns.Count; i++)
                    {
                        string column = columns[i];
                        // Token forms are reduced to a bindable property name. "{name:Author}"
                        // (length 13) becomes Substring(6, 6) = "Author" plus "Name", giving
                        // "AuthorName". "{value:Author}" becomes "AuthorId".
                        if (column.StartsWith("{name:") && column.EndsWith("}"))
                        {
                            column = column.Substring(6, column.Length - 7) + "Name";
                        }
                        else if (column.StartsWith("{value:") && column.EndsWith("}"))
                        {
                            column = column.Substring(7, column.Length - 8) + "Id";
                        }
                        else if (column.StartsWith("{") && column.IndexOf(":") > 0)
                        {
                            int c = column.IndexOf(":");
                            column = column.Substring(c + 1, column.Length - c - 2);
                        }

                        string header = column;
                        // Headers are matched to columns by position; columns beyond the header
                        // count keep their field name as header.
                        if (query.AttributeHeaders.Count > i)
                        {
                            header = query.AttributeHeaders[i];
                        }
                        // Characters that would break a binding path are replaced with "__". For
                        // example "Author.Title" binds to "Author__Title", the same rewrite
                        // applied to "$" in the row values above.
                        if (column.Contains(":"))
                        {
                            column = column.Replace(":", "__");
                        }

                        if (column.Contains("."))
                        {
                            column = column.Replace(".", "__");
                        }

                        if (column.Contains("$"))
                        {
                            column = column.Replace("$", "__");
                        }

                        var col = new DataGridTextColumn
                        {
                            Header = header,
                            Binding = new Binding(column)
                        };

                        grd_Test.Columns.Add(col);                        
                    }
                }
                else
                {

                    grd_Test.Columns.Clear();
                    grd_Test.AutoGenerateColumns = true;                    
                }

                grd_Test.ItemsSource = datasource;
            });
        }

        private void CheckBox_Checked(object sender, RoutedEventArgs e)
        {
            if (!SuspendUpdates)
            {
                ApplyValues();
            }
        }

        /// <summary>
        /// Opens the criteria designer over the loaded list's sorted field names, centred on the
        /// main window. For a 1000x800 window and a 330x360 dialog the position is (335, 220).
        /// </summary>
        private void bt_DesignLookupCriteria_Click(object sender, RoutedEventArgs e)
        {
            if (this.SelectedList == null)
            {
                DialogWindow.ShowErrorMessageBox("You must select a list first","", Localizer.Instance.GetTranslation("Generic_Error"));
                return;
            }
            List<string> columns = new List<string>();
            foreach (BELRELIO.PowerForms.Lib.WSListInfo.Field field in SelectedList.Fields)
            {
                columns.Add(field.Name);
            }
            columns.Sort();
            ListQueryCriteriaDesigner ctrl = new ListQueryCriteriaDesigner();
            ctrl.FlowDirection = this.FlowDirection;
            ctrl.Init(txt_Criteria.Text, columns);
            DialogWindow designer = new DialogWindow();
            designer.FontFamily = this.FontFamily;
            Size size = new Size(330, 360);
            Point pos = new Point(((Application.Current.MainWindow.ActualWidth / 2) - (size.Width / 2)), ((Application.Current.MainWindow.ActualHeight / 2) - (size.Height / 2)));
            designer.Init(ctrl, "Setup Criteria", pos, size);
            ctrl.OKClicked += (s3, e3) =>
                                  {
                                      designer.Close();
                                      // The handler is invoked by hand so the new text reaches the
                                      // query (unless updates are suspended) before the label,
                                      // which reads the query's Criteria, is rebuilt.
                                      txt_Criteria.Text = ctrl.CriteriaString;
                                      TextBox_TextChanged(null, null);
                                      txt_Criteria_LostFocus(null, null);
                                      FixCriteriaLabel();
                                      bt_DesignLookupCriteria.IsEnabled = true;
                                  };

            ctrl.CancelClicked += (s3, e3) =>
                                      {
                                          designer.Close();
                                          bt_DesignLookupCriteria.IsEnabled = true;
                                      };
            designer.DialogClosed += (s3, e3) =>
                                         {
                                             bt_DesignLookupCriteria.IsEnabled = true;
                                         };
            designer.ShowDialog();
                      
        }

        /// <summary>
        /// Shows the query's criteria one spec per line, or "No Criteria" when there is no query or
        /// its Criteria list is empty.
        /// </summary>
        private void FixCriteriaLabel()
        {
            lbl_Criteria.Text = "";
            ListQuery sel = GetSelectedQuery();
            if (sel == null || sel.Criteria.Count == 0)
            {
                lbl_Criteria.Text = "No Criteria";
                return;
            }

            foreach (SearchSpec spec in sel.Criteria)
            {
                if (lbl_Criteria.Text != "")
                {
                    lbl_Criteria.Text += "\n";
                }
                    
                // The last spec uses the NoClause display form, since no spec follows it.
                if (spec == sel.Criteria.Last())
                {
                    lbl_Criteria.Text += spec.ShortDisplayStringNoClause;
                }
                else
                {
                    lbl_Criteria.Text += spec.ShortDisplayString;
                }
            }
        }

        /// <summary>
        /// Attribute selection also passes the header box, so headers can be seeded from the chosen
        /// attributes.
        /// </summary>
        private void bt_SetupAttributes_Click(object sender, RoutedEventArgs e)
        {
            if (this.SelectedList == null) return;
            List<string> columns = new List<string>();
            foreach (BELRELIO.PowerForms.Lib.WSListInfo.Field field in SelectedList.Fields)
            {
                columns.Add(field.Name);
            }
            columns.Sort();
            SetupFieldList(txt_Attributes, columns.ToArray(), txt_AttributeHeaders);

        }


        /// <summary>
        /// Shared modal picker that writes the chosen fields into txt as a delimited string. When
        /// txt2 is given and empty, it receives the same text, so headers default to the field
        /// names.
        /// </summary>
        private void SetupFieldList(TextBox txt, string[] fields, TextBox txt2)
        {
            
            ListQueryAttributeDesigner ctrl = new ListQueryAttributeDesigner();
            ctrl.FlowDirection = this.FlowDirection;
            ctrl.Init(txt.Text, fields);
            DialogWindow designer = new DialogWindow();
            designer.FontFamily = this.FontFamily;
            Size size = new Size(330, 360);
            Point pos = new Point(((Application.Current.MainWindow.ActualWidth / 2) - (size.Width / 2)), ((Application.Current.MainWindow.ActualHeight / 2) - (size.Height / 2)));
            designer.Init(ctrl, "Setup Attributes", pos, size);
            ctrl.OKClicked += (s3, e3) =>
            {
                designer.Close();
                txt.Focus();
                txt.Text = ctrl.AttributesString;

                if (txt2 != null && String.IsNullOrEmpty(txt2.Text))
                {
                    txt2.Text = txt.Text;
                }

                // bt_SetupAttributes is re-enabled here whichever button opened the picker.
                bt_SetupAttributes.IsEnabled = true;
            };

            ctrl.CancelClicked += (s3, e3) =>
            {
                designer.Close();
                bt_SetupAttributes.IsEnabled = true;
            };
            designer.DialogClosed += (s3, e3) =>
            {
                bt_SetupAttributes.IsEnabled = true;
            };
            designer.ShowDialog();
        }

        /// <summary>
        /// Edits the positional header list used by FillGrid; it is not tied to SelectedList and
        /// works with no list loaded.
        /// </summary>
        private void bt_SetupAttributeHeaders_Click(object sender, RoutedEventArgs e)
        {
            DelimitedListDesigner ctrl = new DelimitedListDesigner();
            ctrl.FlowDirection = this.FlowDirection;
            ctrl.Init(txt_AttributeHeaders.Text, "Header1");
            DialogWindow designer = new DialogWindow();
            designer.FontFamily = this.FontFamily;
            Size size = new Size(300, 330);
            Point pos = new Point(Application.Current.MainWindow.ActualWidth / 2 - size.Width / 2, Application.Current.MainWindow.ActualHeight / 2 - size.Height / 2);
            designer.Init(ctrl, "Setup Attribute Headers", pos, size);
            ctrl.OKClicked += (s2, e2) =>
            {
                designer.Close();
                txt_AttributeHeaders.Focus();
                txt_AttributeHeaders.Text = ctrl.DelimitedString;
            };

            ctrl.CancelClicked += (s2, e2) =>
            {
                designer.Close();
            };
            designer.ShowDialog();
        }

        /// <summary>
        /// Clicking the criteria label opens the designer instead of editing text directly.
        /// </summary>
        private void lbl_Criteria_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            bt_DesignLookupCriteria_Click(null, null);
        }
        private void txt_Criteria_LostFocus(object sender, RoutedEventArgs e)
        {
            lbl_Criteria.Visibility = Visibility.Visible;
            txt_Criteria.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Switches between plain column and aggregated panels. Each switch empties the text of the
        /// mode being left, so stale fields cannot be saved alongside the active ones.
        /// </summary>
        private void chk_Aggregated_Checked(object sender, RoutedEventArgs e)
        {
            if (chk_Aggregated.IsChecked.Value)
            {
                lbl_Columns.Visibility = Visibility.Collapsed;
                grd_Columns.Visibility =  Visibility.Collapsed;
                lbl_GroupByFields.Visibility = Visibility.Visible;
                lbl_SummaryFilds.Visibility = Visibility.Visible;
                grd_GroupByFields.Visibility = Visibility.Visible;
                grd_SummaryFields.Visibility = Visibility.Visible;

                txt_Attributes.Text = "";
                

            }
            else
            {
                lbl_Columns.Visibility = Visibility.Visible;
                grd_Columns.Visibility = Visibility.Visible;
                lbl_GroupByFields.Visibility = Visibility.Collapsed;
                lbl_SummaryFilds.Visibility = Visibility.Collapsed;
                grd_GroupByFields.Visibility = Visibility.Collapsed;
                grd_SummaryFields.Visibility = Visibility.Collapsed;
                txt_SummaryFields.Text = "";
                txt_GroupByFields.Text = "";
            }
        }

        /// <summary>
        /// Passing null for the header box means summary fields never seed the attribute headers;
        /// group-by below does the same.
        /// </summary>
        private void bt_SetupSummaryFields_Click(object sender, RoutedEventArgs e)
        {
            if (this.SelectedList == null) return;
            List<string> columns = new List<string>();
            foreach (BELRELIO.PowerForms.Lib.WSListInfo.Field field in SelectedList.Fields)
            {
                columns.Add(field.Name);
            }
            columns.Sort();
            SetupFieldList(txt_SummaryFields, columns.ToArray(), null);
        }

        private void bt_SetupGroupByFields_Click(object sender, RoutedEventArgs e)
        {
            if (this.SelectedList == null) return;
            List<string> columns = new List<string>();
            foreach (BELRELIO.PowerForms.Lib.WSListInfo.Field field in SelectedList.Fields)
            {
                columns.Add(field.Name);
            }
            columns.Sort();
            SetupFieldList(txt_GroupByFields, columns.ToArray(), null);
        }

        /// <summary>
        /// Skipped while loading, because LoadSelectedList calls HandleMultiSort itself with the
        /// correct transfer choice.
        /// </summary>
        private void chk_MultiSort_Checked(object sender, RoutedEventArgs e)
        {
            if (this.SuspendUpdates) return;
            HandleMultiSort(true);
        }

        /// <summary>
        /// Shows the multi-sort text or the single sort combo. With transferValue true the current
        /// sort is converted into the other form, e.g. "Created" descending in the combo becomes
        /// "Created-", so switching modes keeps the first sort.
        /// </summary>
        public void HandleMultiSort(bool transferValue)
        {
            if (chk_MultiSort.IsChecked.Value)
            {
                txt_MultiSort.Visibility = Visibility.Visible;
                lbl_MultiSort.Visibility = Visibility.Visible;
                cmb_Sort.Visibility = Visibility.Collapsed;
                chk_SortAscending.Visibility = Visibility.Collapsed;

                if (transferValue) 
                {
                    txt_MultiSort.Text = "";
                    if (cmb_Sort.SelectedItem != null)
                    {
                        txt_MultiSort.Text = (cmb_Sort.SelectedItem as ComboItem).Name;
                        if (!chk_SortAscending.IsChecked.Value)
                        {
                            txt_MultiSort.Text += "-";
                        }
                    }
                }
            }
            else
            {
                txt_MultiSort.Visibility = Visibility.Collapsed;
                lbl_MultiSort.Visibility = Visibility.Collapsed;
                cmb_Sort.Visibility = Visibility.Visible;
                chk_SortAscending.Visibility = Visibility.Visible;

                // Only the first sort survives the switch back. For "Title-;Created", ascending is
                // unchecked and "Title" is looked up in cmb_Sort. The combo is first reset to the
                // "-" entry.
                if (transferValue && !String.IsNullOrEmpty(txt_MultiSort.Text))
                {
                    cmb_Sort.SelectedIndex = 0;
                    string[] sorts = txt_MultiSort.Text.Split(";".ToCharArray());
                    string sort = sorts[0];
                    chk_SortAscending.IsChecked = true;
                    if (sort.EndsWith("-"))
                    {
                        chk_SortAscending.IsChecked = false;
                        sort = sort.Substring(0, sort.Length - 1);
                    }
                    Utils.SetComboValue(cmb_Sort, sort, true);
                }
               
            }
        }

    }
}
