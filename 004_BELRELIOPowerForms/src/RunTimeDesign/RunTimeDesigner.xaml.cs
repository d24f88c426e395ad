namespace BELRELIO.PowerForms.RunTimeDesign
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using BELRELIO.PowerForms.Controls;

    /// <summary>
    /// The design surface: the template's tabs, their tab sections and sections, and the controls
    /// of each section as tiles in its grid, beside the toolbox. Tiles are dragged between cells
    /// (or from the toolbox) over RootCanvas; dropping one on the toolbox hides it. Every change
    /// goes into the template at once, and the surface is then built again from it.
    /// </summary>
    public partial class RunTimeDesigner : UserControl
    {
        public event EventHandler SaveClicked;
        public event EventHandler CancelClicked;

        FormTemplate Template;
        DesignerControl SelectedControl;
        FormSectionControl SelectedSection;

        /// <summary>
        /// Where the pointer holds the dragged tile, from the tile's top left corner.
        /// </summary>
        public Point DragOffset;

        /// <summary>
        /// The grid the dragged tile came from; null when it came from the toolbox.
        /// </summary>
        public SectionGrid DragSourceGrid;

        private DesignerControl _DraggedControl;
        /// <summary>
        /// The tile being dragged over RootCanvas. Setting one captures the mouse, so the move and
        /// the drop come here wherever the pointer goes.
        /// </summary>
        public DesignerControl DraggedControl
        {
            get { return _DraggedControl; }
            set
            {
                _DraggedControl = value;
                if (_DraggedControl != null)
                    LayoutRoot.CaptureMouse();
            }
        }

        /// <summary>
        /// While on, a click on a tile gives it the format of the selected tile's control, which
        /// stays selected.
        /// </summary>
        public bool FormatPainterOn
        {
            get { return bt_FormatPainter.IsChecked == true; }
        }

        public RunTimeDesigner()
        {
            InitializeComponent();
            toolbox.DesignerInstance = this;
        }

        public void Init(FormTemplate template)
        {
            Template = template;
            // A template without tabs gets one, so sections and controls have somewhere to go.
            if (Template.Tabs.Count == 0)
                AddTab();

            FlowDirection = Template.RTL ? FlowDirection.RightToLeft : FlowDirection.LeftToRight;
            Width = App.DesignerSize.Width;
            Height = App.DesignerSize.Height;
            HorizontalAlignment = HorizontalAlignment.Left;
            VerticalAlignment = VerticalAlignment.Top;
            Margin = new Thickness(App.DesignerOffset.X, App.DesignerOffset.Y, 0, 0);

            Redraw();
        }

        public FormTemplate GetFormTemplate()
        {
            Template.SortControlsByPosition();
            return Template;
        }

        #region Layout
        /// <summary>
        /// Builds the tabs again from the template, keeping the selected tab, and reloads the
        /// toolbox.
        /// </summary>
        void Redraw()
        {
            int selectedTab = Math.Max(tab_Form.SelectedIndex, 0);
            SelectedControl = null;
            SelectedSection = null;
            tab_Form.Items.Clear();

            foreach (FormTab tab in Template.Tabs)
            {
                tab_Form.Items.Add(new TabItem()
                {
                    Header = string.IsNullOrEmpty(tab.Header) ? "[Untitled]" : tab.Header,
                    Tag = tab,
                    Content = new ScrollViewer()
                    {
                        HorizontalScrollBarVisibility = ScrollBarVisibility.Auto,
                        VerticalScrollBarVisibility = ScrollBarVisibility.Auto,
                        Content = CreateTabGrid(tab)
                    }
                });
            }
            tab_Form.SelectedIndex = Math.Min(selectedTab, tab_Form.Items.Count - 1);

            toolbox.LoadActivities(Template);
        }

        /// <summary>
        /// One cell per tab section, at its row and column; the tab section stacks its sections. A
        /// section naming no tab section of the tab goes into the first one.
        /// </summary>
        Grid CreateTabGrid(FormTab tab)
        {
            Grid grid = new Grid();
            int rows = tab.TabSections.Max(a => a.GridRow + a.GridRowSpan);
            int cols = tab.TabSections.Max(a => a.GridColumn + a.GridColumnSpan);
            for (int i = 0; i < rows; i++)
                grid.RowDefinitions.Add(new RowDefinition() { Height = GridLength.Auto });
            for (int i = 0; i < cols; i++)
                grid.ColumnDefinitions.Add(new ColumnDefinition());

            foreach (TabSection ts in tab.TabSections)
            {
                ts.Stack = new StackPanel();
                Grid.SetRow(ts.Stack, ts.GridRow);
                Grid.SetColumn(ts.Stack, ts.GridColumn);
                Grid.SetRowSpan(ts.Stack, ts.GridRowSpan);
                Grid.SetColumnSpan(ts.Stack, ts.GridColumnSpan);
                grid.Children.Add(ts.Stack);
            }

            foreach (FormSection section in Template.Sections.Where(a => a.ParentTab == tab))
            {
                TabSection ts = tab.TabSections.FirstOrDefault(a => a.ID == section.ParentTabSection) ?? tab.TabSections[0];
                ts.Stack.Children.Add(CreateSectionControl(section));
            }

            return grid;
        }

        FormSectionControl CreateSectionControl(FormSection section)
        {
            // The blank row at the end takes drops below the last control. Rows keep a height
            // even when empty, so every cell can be dropped on.
            SectionGrid grid = section.CreateGrid(true);
            foreach (RowDefinition row in grid.RowDefinitions)
                row.MinHeight = 26;

            foreach (FormControl c in section.Controls.Where(a => !a.IsHidden))
            {
                DesignerControl dc = CreateDesignerControl(c);
                Grid.SetRow(dc, c.GridRow);
                Grid.SetColumn(dc, Math.Min(c.GridColumn, section.Columns - 1));
                Grid.SetRowSpan(dc, Math.Max(c.GridRowSpan, 1));
                Grid.SetColumnSpan(dc, Math.Max(c.GridColumnSpan, 1));
                grid.Children.Add(dc);
            }

            FormSectionControl fsc = new FormSectionControl();
            fsc.Margin = new Thickness(2);
            fsc.Init(grid, section, true);
            fsc.sectionMouseDown += (s, e) => SelectSection(fsc);
            fsc.PropertiesClicked += (s, e) =>
            {
                SelectSection(fsc);
                SectionPropertiesEditor editor = new SectionPropertiesEditor();
                editor.Init(section, Template);
                ShowEditor(editor, "Section Properties", new Size(360, 420), null);
            };
            return fsc;
        }

        DesignerControl CreateDesignerControl(FormControl c)
        {
            DesignerControl dc = new DesignerControl();
            dc.Designer = this;
            dc.Init(c);
            dc.Margin = new Thickness(1);
            dc.ControlMouseDown += DesignerControl_MouseDown;
            dc.PropertiesButtonClicked += (s, e) => ShowControlProperties(c);
            dc.WizardClicked += (s, e) => ShowWizard(c);
            dc.MoreColspanClicked += (s, e) => ChangeSpan(c, 1, 0);
            dc.LessColspanClicked += (s, e) => ChangeSpan(c, -1, 0);
            dc.MoreRowSpanClicked += (s, e) => ChangeSpan(c, 0, 1);
            dc.LessRowSpanClicked += (s, e) => ChangeSpan(c, 0, -1);
            return dc;
        }

        /// <summary>
        /// A span stays at least 1, and the column span ends within the section's columns.
        /// </summary>
        void ChangeSpan(FormControl c, int columns, int rows)
        {
            int colspan = Math.Max(1, c.GridColumnSpan + columns);
            if (c.ParentSection != null)
                colspan = Math.Min(colspan, c.ParentSection.Columns - c.GridColumn);
            c.GridColumnSpan = Math.Max(1, colspan);
            c.GridRowSpan = Math.Max(1, c.GridRowSpan + rows);
            Redraw();
        }

        void SelectSection(FormSectionControl fsc)
        {
            if (SelectedSection != null)
                SelectedSection.IsDesignerSelected = false;
            SelectedSection = fsc;
            fsc.IsDesignerSelected = true;
        }
        #endregion

        #region Drag and drop
        /// <summary>
        /// With the format painter on, the click formats the tile. Otherwise it selects the tile
        /// and lifts it out of its grid onto RootCanvas, where it follows the pointer.
        /// </summary>
        void DesignerControl_MouseDown(object sender, MouseButtonEventArgs e)
        {
            DesignerControl dc = sender as DesignerControl;
            if (FormatPainterOn)
            {
                if (SelectedControl != null && SelectedControl != dc)
                    CopyFormat(SelectedControl.Control, dc.Control);
                return;
            }

            if (SelectedControl != null)
                SelectedControl.IsSelected = false;
            SelectedControl = dc;
            dc.IsSelected = true;

            Point mouse = e.GetPosition(RootCanvas);
            DragOffset = e.GetPosition(dc);
            double width = dc.ActualWidth;
            double height = dc.ActualHeight;

            DragSourceGrid = dc.Parent as SectionGrid;
            DragSourceGrid.Children.Remove(dc);
            dc.Width = width;
            dc.Height = height;
            Canvas.SetLeft(dc, mouse.X - DragOffset.X);
            Canvas.SetTop(dc, mouse.Y - DragOffset.Y);
            RootCanvas.Children.Add(dc);
            DraggedControl = dc;
        }

        void LayoutRoot_MouseMove(object sender, MouseEventArgs e)
        {
            if (DraggedControl == null)
                return;

            Point mouse = e.GetPosition(RootCanvas);
            Canvas.SetLeft(DraggedControl, mouse.X - DragOffset.X);
            Canvas.SetTop(DraggedControl, mouse.Y - DragOffset.Y);
        }

        /// <summary>
        /// On a free cell of a section the control takes that cell, keeping its spans; on the
        /// toolbox it is hidden; anywhere else, or on a taken cell, nothing changes.
        /// </summary>
        void LayoutRoot_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            if (DraggedControl == null)
                return;

            DesignerControl dc = DraggedControl;
            FormControl c = dc.Control;
            DraggedControl = null;
            DragSourceGrid = null;
            LayoutRoot.ReleaseMouseCapture();
            RootCanvas.Children.Remove(dc);

            if (IsInside(e, toolbox))
            {
                c.Hide();
            }
            else
            {
                foreach (FormSection section in Template.Sections)
                {
                    SectionGrid grid = section.Grid;
                    if (grid == null || !grid.IsVisible || !IsInside(e, grid))
                        continue;

                    Point p = e.GetPosition(grid);
                    int row = GetIndex(grid.RowDefinitions.Select(a => a.ActualHeight), p.Y);
                    int col = GetIndex(grid.ColumnDefinitions.Select(a => a.ActualWidth), p.X);
                    FormControl other = section.GetControlInsideCell(row, col);
                    if (other == null || other == c)
                    {
                        int colspan = Math.Min(Math.Max(c.GridColumnSpan, 1), section.Columns - col);
                        Template.ChangePositionOfControl(c, section, row, col, colspan, Math.Max(c.GridRowSpan, 1));
                        // A field placed on the form is saved with it from now on.
                        c.NotSaved = false;
                    }
                    break;
                }
            }

            Redraw();
        }

        static bool IsInside(MouseEventArgs e, FrameworkElement element)
        {
            Point p = e.GetPosition(element);
            return p.X >= 0 && p.Y >= 0 && p.X < element.ActualWidth && p.Y < element.ActualHeight;
        }

        /// <summary>
        /// The index of the row or column that position falls in, given their sizes in order.
        /// </summary>
        static int GetIndex(IEnumerable<double> sizes, double position)
        {
            int index = 0;
            double end = 0;
            foreach (double size in sizes)
            {
                end += size;
                if (position < end)
                    return index;
                index++;
            }
            return Math.Max(index - 1, 0);
        }

        static void CopyFormat(FormControl source, FormControl target)
        {
            target.FontBold = source.FontBold;
            target.FontItalics = source.FontItalics;
            target.FontSize = source.FontSize;
            target.ForeColor = source.ForeColor;
            target.BackColor = source.BackColor;
            target.CellBackColor = source.CellBackColor;
            target.HAlignment = source.HAlignment;
            target.VAlignment = source.VAlignment;
        }
        #endregion

        #region Editors
        /// <summary>
        /// Shows an editor in a modal dialog centred on the window. With apply, the dialog has OK
        /// and Cancel and OK closes it only when apply succeeds; without, the editor changes the
        /// template as it goes. The surface is built again when the dialog closes.
        /// </summary>
        DialogWindow ShowEditor(FrameworkElement editor, string header, Size size, Func<bool> apply)
        {
            DialogWindow w = new DialogWindow();
            w.FontFamily = FontFamily;
            editor.FlowDirection = FlowDirection;
            FrameworkElement content = editor;

            if (apply != null)
            {
                Grid g = new Grid();
                g.RowDefinitions.Add(new RowDefinition());
                g.RowDefinitions.Add(new RowDefinition() { Height = GridLength.Auto });
                g.Children.Add(editor);
                Button ok = new Button() { Content = "OK", Width = 60, Margin = new Thickness(1), HorizontalAlignment = HorizontalAlignment.Left };
                ok.Click += (s, e) =>
                {
                    if (apply())
                        w.Close();
                };
                Button cancel = new Button() { Content = "Cancel", Width = 60, Margin = new Thickness(1), HorizontalAlignment = HorizontalAlignment.Right };
                cancel.Click += (s, e) => w.Close();
                Grid.SetRow(ok, 1);
                Grid.SetRow(cancel, 1);
                g.Children.Add(ok);
                g.Children.Add(cancel);
                content = g;
            }

            Point position = new Point(Application.Current.MainWindow.ActualWidth / 2 - size.Width / 2, Application.Current.MainWindow.ActualHeight / 2 - size.Height / 2);
            w.Init(content, header, position, size);
            w.ShowFooter = apply == null;
            w.DialogClosed += (s, e) => Redraw();
            w.ShowDialog(null);
            return w;
        }

        void ShowControlProperties(FormControl c)
        {
            FormControlPropertyEditor editor = new FormControlPropertyEditor();
            editor.Init(c, Template);
            ShowEditor(editor, "Control Properties : " + c.Name, new Size(380, 360), editor.ApplyChanges);
        }

        void ShowWizard(FormControl c)
        {
            ControlConfigurationWizard wizard = new ControlConfigurationWizard();
            wizard.Init(c, Template);
            DialogWindow w = ShowEditor(wizard, "Control Wizard : " + c.Name, new Size(420, 420), null);
            w.ShowFooter = false;
            wizard.FinishClicked += (s, e) => w.Close();
            wizard.CancelClicked += (s, e) => w.Close();
        }

        private void bt_Save_Click(object sender, RoutedEventArgs e)
        {
            if (SaveClicked != null)
                SaveClicked(this, null);
        }

        private void bt_Cancel_Click(object sender, RoutedEventArgs e)
        {
            if (CancelClicked != null)
                CancelClicked(this, null);
        }

        private void bt_FormOptions_Click(object sender, RoutedEventArgs e)
        {
            FormOptionsEditor editor = new FormOptionsEditor();
            editor.Init(Template);
            editor.DesignerClose += (s, e2) => bt_Cancel_Click(s, null);
            ShowEditor(editor, "Form Options", new Size(Application.Current.MainWindow.ActualWidth - 20, Application.Current.MainWindow.ActualHeight - 20), () =>
            {
                editor.ApplyChanges();
                return true;
            });
        }

        FormTab AddTab()
        {
            FormTab tab = new FormTab() { Header = "Tab " + (Template.Tabs.Count + 1) };
            tab.TabSections.Add(new TabSection());
            Template.Tabs.Add(tab);
            return tab;
        }

        private void bt_AddTab_Click(object sender, RoutedEventArgs e)
        {
            AddTab();
            Redraw();
            tab_Form.SelectedIndex = tab_Form.Items.Count - 1;
        }

        /// <summary>
        /// Adds an empty section to the tab shown.
        /// </summary>
        private void bt_AddSection_Click(object sender, RoutedEventArgs e)
        {
            FormTab tab = (tab_Form.SelectedItem as TabItem).Tag as FormTab;
            FormSection section = new FormSection() { Header = "Section " + (Template.Sections.Count + 1) };
            section.ChangeParent(tab);
            Template.Sections.Add(section);
            Redraw();
        }

        private void bt_ListQueries_Click(object sender, RoutedEventArgs e)
        {
            ListQueriesEditor editor = new ListQueriesEditor();
            editor.Init(Template.ListQueries, Template);
            ShowEditor(editor, "List Queries", new Size(Application.Current.MainWindow.ActualWidth - 20, Application.Current.MainWindow.ActualHeight - 20), null);
        }

        private void bt_SQLQueries_Click(object sender, RoutedEventArgs e)
        {
            SQLQueryEditor editor = new SQLQueryEditor();
            editor.Init(Template.SQLQueries, Template);
            ShowEditor(editor, "SQL Queries", new Size(Application.Current.MainWindow.ActualWidth - 20, Application.Current.MainWindow.ActualHeight - 20), null);
        }

        private void bt_WebServices_Click(object sender, RoutedEventArgs e)
        {
            WebServiceEditor editor = new WebServiceEditor();
            editor.Init(Template.WebServiceCalls, Template);
            ShowEditor(editor, "Web Services", new Size(Application.Current.MainWindow.ActualWidth - 20, Application.Current.MainWindow.ActualHeight - 20), null);
        }

        private void bt_Migrate_Click(object sender, RoutedEventArgs e)
        {
            MigrateCustomization editor = new MigrateCustomization();
            editor.Init(Template);
            DialogWindow w = ShowEditor(editor, "Migrate", new Size(600, 400), null);
            w.ShowFooter = false;
            editor.OKClicked += (s, e2) => w.Close();
            editor.CancelClicked += (s, e2) => w.Close();
        }
        #endregion
    }
}
