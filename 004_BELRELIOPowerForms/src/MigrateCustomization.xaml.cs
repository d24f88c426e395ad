/*
 * Builds a grid of migration rows from a form template, one row for each lookup control or list
 * query that has a URL. It lets the user pick new targets and writes them back to those template
 * objects on OK. Each row is resolved when it is added. A later change to a row's NewUrl makes the
 * row re-resolve its new lists. On OK, a checkbox chooses whether list and view names or new IDs
 * are stored, and then OKClicked is raised. ServicesRunning is a shared counter that disables both
 * buttons while it is above zero.
 */
namespace BELRELIO.PowerForms
{
    using BELRELIO.PowerForms.Core;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Documents;
    using System.Windows.Ink;
    using System.Windows.Media.Animation;


    public partial class MigrateCustomization : UserControl
    {
        public event EventHandler CancelClicked;
        public event EventHandler OKClicked;

        private object locker= new object();
        /// <summary>
        /// Both buttons are enabled only while the count is zero: setting it to 2 disables them,
        /// and setting it back to 0 enables them again. The lock guards only the field. The setter
        /// also changes WPF buttons, which WPF allows only on the thread that owns them.
        /// </summary>
        internal int ServicesRunning
        {
            get { lock (locker) { return _ServicesRunning; } }
            set { lock (locker) { _ServicesRunning = value; bt_Cancel.IsEnabled = _ServicesRunning == 0; bt_OK.IsEnabled =  _ServicesRunning == 0; } }
        }
        private int _ServicesRunning = 0;

        public FormTemplate FormTemplate;
        List<MigrationItem> MigItems = new List<MigrationItem>();
        public MigrateCustomization()
        {
            InitializeComponent();
        }

        public void Init(FormTemplate template)
        {
            FormTemplate = template;
            // A new list is created on each call, so calling Init again rebuilds the rows from the
            // given template.
            this.MigItems = new List<MigrationItem>();
            foreach (var item in FormTemplate.Controls)
            {
                // NewUrl starts as the current URL, so a row the user leaves untouched writes back
                // the URL it already had.
                if (!string.IsNullOrEmpty(item.Lookup_Url))
                {
                    MigrationItem m = new MigrationItem(FormTemplate) ;
                    m.Type = "Lookup";
                    m.Url = item.Lookup_Url;
                    m.ListIdOrName = item.Lookup_ListId;
                    m.ViewIdOrName = item.Lookup_ViewId;
                    m.NewUrl = item.Lookup_Url;
                    m.Source = item.Name;
                    m.Tag = item;
                    m.parentForm = this;
                    AddMigrationItem(m);
                }
            }

            foreach (var item in FormTemplate.ListQueries)
            {
                if (!string.IsNullOrEmpty(item.Url))
                {
                    MigrationItem m = new MigrationItem(FormTemplate);
                    m.Type = "List Query";
                    m.Url = item.Url;
                    m.ListIdOrName = item.ListId;
                    m.ViewIdOrName = item.ViewId;
                    m.NewUrl = item.Url;
                    m.Source = item.Name;
                    m.Tag = item;
                    m.parentForm = this;
                    AddMigrationItem(m);
                }
            }

            // The grid is bound to a plain List only after every row has been added.
            grd_Data.ItemsSource = MigItems;
            foreach (var item in MigItems)
            {
                // Handlers are attached after all rows exist, so the first Resolve inside
                // AddMigrationItem does not pass through here. Both row types react only to NewUrl
                // changes.
                item.PropertyChanged += new PropertyChangedEventHandler((s, e) =>
                {
                    MigrationItem mi = s as MigrationItem;
                    if (mi.Type == "Lookup" && e.PropertyName == "NewUrl")
                    {
                        mi.ResolveNewLists();
                    }
                    else if (mi.Type == "List Query" && e.PropertyName == "NewUrl")
                    {
                        mi.ResolveNewLists();
                    }
                });
            }
        }
        private void AddMigrationItem(MigrationItem item)
        {
            // check for duplicates
            foreach (MigrationItem m in MigItems)
            {
                // Rows count as duplicates when they share the same Tag reference and the same
                // Type. A skipped item is never added and never resolved.
                if (item.Tag == m.Tag && item.Type == m.Type)
                    return;
            }
            MigItems.Add(item);
            item.Resolve();
        }

        private void bt_OK_Click(object sender, RoutedEventArgs e)
        {
            // "[ERROR]" is the marker compared against NewListName and NewViewName. In ID mode, a
            // single unresolved row stops the whole save before any row is written back.
            if (!chk_StoreNames.IsChecked.Value && MigItems.Any(item => item.NewListName == "[ERROR]" || item.NewViewName == "[ERROR]"))
            {
                Controls.DialogWindow.ShowErrorMessageBox("Unresolved lists/views found. Select the 'Export Names' option if the target servers are not accessible.", "", Localizer.Instance.GetTranslation("Generic_Error"), false);
                return;
            }
            foreach (var item in MigItems)
            {
                if (item.Type == "Lookup")
                {
                    // Tag holds the FormControl for Lookup rows and the ListQuery for List Query
                    // rows, as set in Init.
                    FormControl f = item.Tag as FormControl;
                    // In names mode, ListName and ViewName go into the ID fields. In ID mode, the
                    // resolved NewListId and NewViewId are stored instead. Both modes store
                    // NewUrl.
                    if (chk_StoreNames.IsChecked.Value)
                    {
                        f.Lookup_ListId = item.ListName;
                        f.Lookup_Url = item.NewUrl;
                        f.Lookup_ViewId = item.ViewName;
                    }
                    else
                    {
                        f.Lookup_ListId = item.NewListId;
                        f.Lookup_Url = item.NewUrl;
                        f.Lookup_ViewId = item.NewViewId;
                    }

                }
                else if (item.Type == "List Query")
                {
                    BELRELIO.PowerForms.Core.ListQuery lq = item.Tag as BELRELIO.PowerForms.Core.ListQuery;
                    if (chk_StoreNames.IsChecked.Value)
                    {
                        lq.ListId = item.ListName;
                        lq.Url = item.NewUrl;
                        lq.ViewId = item.ViewName;
                    }
                    else
                    {
                        lq.ListId = item.NewListId;
                        lq.Url = item.NewUrl;
                        lq.ViewId = item.NewViewId;
                    }
                }
            }

            // Raised with null event args, and only after every row has been written back.
            if (OKClicked != null)
                OKClicked(this, null);
        }

        private void bt_Cancel_Click(object sender, RoutedEventArgs e)
        {
            // Cancel writes nothing back to the template.
            if (CancelClicked != null)
                CancelClicked(this, null);
        }
    }
}
