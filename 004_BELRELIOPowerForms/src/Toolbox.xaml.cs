/*
 * Builds and shows the palette of a run-time form designer. LoadActivities fills three groups from
 * a FormTemplate: control type names to add, hidden or section-less controls, and controls flagged
 * NotSaved. It then calls FixToolbox, which redraws the group buttons and the item rows of the
 * selected group. Pressing a row creates a DesignerControl under the mouse on the designer's root
 * canvas and hands it to the designer as the dragged control. DesignerInstance must be set, and
 * LoadActivities called, before rows can be shown or dragged.
 */
using System;
using BELRELIO.PowerForms;
using BELRELIO.PowerForms.Core;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Collections.Generic;
using BELRELIO.PowerForms.RunTimeDesign;
using BELRELIO.PowerForms.Controls;
using System.Windows.Media.Imaging;
namespace BELRELIO.PowerForms
{
    public partial class Toolbox : UserControl
    {
        /// <summary>
        /// Set by LoadActivities and read later by the delete handler, the property editor and new
        /// controls created from type names.
        /// </summary>
        FormTemplate FormTemplate;
        /// <summary>
        /// Dereferenced without a check when a row is pressed, so it must be assigned before the
        /// toolbox is used.
        /// </summary>
        public RunTimeDesigner DesignerInstance { get; set; }
        /// <summary>
        /// Emptied and refilled on every LoadActivities call; FixToolbox reads it to draw buttons
        /// and rows.
        /// </summary>
        List<ToolboxGroup> Groups = new List<ToolboxGroup>();
        /// <summary>
        /// Holds the tag of the last shown group, so a reload such as the one after a delete
        /// reopens the same group. Empty means the "ADD" group.
        /// </summary>
        public string GroupToSelect = "";
        public Toolbox()
        {
            InitializeComponent();
            this.MouseLeftButtonUp += Toolbox_MouseLeftButtonUp;
        }

        void Toolbox_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {

        }
        /// <summary>
        /// Stores the raw tag before an empty tag is replaced by "ADD", so GroupToSelect can stay
        /// empty and still resolve to "ADD" on the next call.
        /// </summary>
        void FixToolbox(string tagToSelect)
        {
            GroupToSelect = tagToSelect;
            GroupButtons.Children.Clear();
            grd_Toolbox.Children.Clear();
            grd_Toolbox.RowDefinitions.Clear();
            ToolboxGroup g = null;
            if (string.IsNullOrEmpty(tagToSelect))
                tagToSelect = "ADD";
            // Every group gets a button, but only the group whose Tag matches is drawn bold and
            // has its rows listed below.
            foreach (ToolboxGroup tg in Groups)
            {
                if (tg.Tag == tagToSelect)
                    g = tg;
                GroupButton b = new GroupButton();
                b.Tag = tg;
                b.Height = 24;
                b.SetText(tg.DisplayName);

                if (tg == g)
                    b.FontWeight = FontWeights.Bold;
                // Clicking a group button redraws with that group's tag, then replays the
                // story_Opacity storyboard from the control's resources.
                b.ButtonClicked += (s, e) =>
                {
                    GroupButton gb = s as GroupButton;
                    ToolboxGroup _g = gb.Tag as ToolboxGroup;
                    FixToolbox(_g.Tag);
                    ((Storyboard)Resources["story_Opacity"]).Begin(this);
                };
                GroupButtons.Children.Add(b);
            }
            // Each item gets its own auto-height row, and its Border is placed in row i of
            // grd_Toolbox.
            for (int i = 0; i < g.Items.Count; i++)
            {
                ToolboxItem t = g.Items[i];
                grd_Toolbox.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });

                Border b = new Border();
                GradientStopCollection gs = new GradientStopCollection();
                GradientStop g1 = new GradientStop() { Color = Colors.White, Offset = 0 };
                GradientStop g2 = new GradientStop() { Color = Color.FromArgb(255, 200, 200, 170), Offset = 1 };
                gs.Add(g1);
                gs.Add(g2);
                // At an angle of 90 degrees the white-to-tan gradient runs from the top of the row
                // to the bottom.
                LinearGradientBrush f = new LinearGradientBrush(gs, 90);
                b.Background = f;
                b.BorderBrush = new SolidColorBrush(Color.FromArgb(255, 30, 30, 30));
                b.BorderThickness = new Thickness(1);
                b.SetValue(Grid.RowProperty, i);
                b.SetValue(Grid.ColumnProperty, 0);
                // Pressing the row starts the drag; the mouse-up handler does nothing.
                b.MouseLeftButtonDown += new MouseButtonEventHandler(b_MouseLeftButtonDown);
                b.MouseLeftButtonUp += new MouseButtonEventHandler(b_MouseLeftButtonUp);
                // b_MouseLeftButtonDown reads the ToolboxItem back from this Tag.
                b.Tag = t;
                Grid gb = new Grid();
                // The star column holds the name and the auto column holds the icons, so long
                // names wrap instead of pushing the icons out.
                gb.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1,GridUnitType.Star) });
                gb.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1, GridUnitType.Auto) });
                TextBlock tb = new TextBlock();
                tb.Text = t.Name;
                tb.HorizontalAlignment = System.Windows.HorizontalAlignment.Left;
                tb.VerticalAlignment = System.Windows.VerticalAlignment.Center;
                tb.TextWrapping = TextWrapping.Wrap;
                tb.Margin = new Thickness(2);
                tb.TextAlignment = TextAlignment.Center;
                tb.SetValue(Grid.ColumnProperty, 0);
                gb.Children.Add(tb);
                // Only the hidden-controls group gets the delete and properties icons.
                if (g.Tag == "CONTROLS")
                {
                    Image delImage = new Image();
                    // The icon carries the FormControl itself, so its handler needs neither the
                    // row nor the ToolboxItem.
                    delImage.Tag = t.Control;
                    delImage.Width = 14;
                    delImage.Height = 14;
                    delImage.HorizontalAlignment = System.Windows.HorizontalAlignment.Right;
                    delImage.Source = new BitmapImage(new Uri("/BELRELIO.PowerWebForms.Designer;component/Images/delete2.png", UriKind.Relative));
                    delImage.SetValue(Grid.ColumnProperty, 1);
                    delImage.Cursor = Cursors.Hand;
                    gb.Children.Add(delImage);
                    // Removes the control from its own template, then rebuilds every group from
                    // FormTemplate; GroupToSelect is still "CONTROLS", so the same list reappears.
                    // Handled stops the press from bubbling to the Border, which would otherwise
                    // start dragging the removed control.
                    delImage.MouseLeftButtonDown += (s, e) =>
                        {
                            Image buttonClicked = s as Image;
                            FormControl fc = buttonClicked.Tag as FormControl;
                            fc.ParentTemplate.Controls.Remove(fc);
                            LoadActivities(FormTemplate);
                            e.Handled = true;
                        };
                    Image editImage = new Image();
                    editImage.Tag = t.Control;
                    editImage.Width = 14;
                    editImage.Height = 14;
                    editImage.HorizontalAlignment = System.Windows.HorizontalAlignment.Right;
                    editImage.Source = new BitmapImage(new Uri("/BELRELIO.PowerWebForms.Designer;component/Images/gear.png", UriKind.Relative));
                    editImage.SetValue(Grid.ColumnProperty, 1);
                    // Both icons sit right-aligned in column 1; the 20-pixel right margin places
                    // the gear to the left of the 14-pixel delete icon.
                    editImage.Margin = new Thickness(1, 1, 20, 1);
                    editImage.Cursor = Cursors.Hand;
                    gb.Children.Add(editImage);
                    editImage.MouseLeftButtonDown += (s, e) =>
                          {
                              Image buttonClicked = s as Image;
                              FormControl fc = buttonClicked.Tag as FormControl;
                              HiddenControlPropertiesClicked(fc, buttonClicked);
                              e.Handled = true;
                          };
                }
                b.Child = gb;
                grd_Toolbox.Children.Add(b);
            }
        }
        /// <summary>
        /// Shows a modal dialog holding a FormControlPropertyEditor for fc. On a successful OK it
        /// rewrites the name shown in the row that owns img.
        /// </summary>
        void HiddenControlPropertiesClicked(FormControl fc, Image img)
        {
            DialogWindow w = new DialogWindow();
            w.ShowCloseButton = false;
            w.FontFamily = new System.Windows.Media.FontFamily("Tahoma");
            FormControlPropertyEditor editor = new FormControlPropertyEditor();
            editor.FlowDirection = this.FlowDirection;
            editor.Init(fc, FormTemplate);
            Grid g = new Grid();
            g.RowDefinitions.Add(new RowDefinition());
            // Row 0 takes the remaining space for the editor; row 1 sizes to the buttons, with OK
            // aligned left and Cancel aligned right in the same row.
            g.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
            Button b1 = new Button() { Content = "OK", Width = 60, Margin = new Thickness(1), HorizontalAlignment = System.Windows.HorizontalAlignment.Left };
            b1.Click += (s2, e2) =>
                {
                    // The dialog closes only when ApplyChanges returns true; otherwise it stays
                    // open so the values can be corrected.
                    if (editor.ApplyChanges())
                    {
                        Grid g2 = img.Parent as Grid;
                        if (g2 != null)
                        {
                            // Index 0 is the name TextBlock, because FixToolbox adds it before the
                            // icons.
                            TextBlock tb = g2.Children[0] as TextBlock;
                            if (tb != null)
                                tb.Text = fc.Name;
                        }
                        w.Close();
                    }
                };
            b1.SetValue(Grid.RowProperty, 1);
            g.Children.Add(b1);
            Button b2 = new Button() { Content = "Cancel", Width = 60, Margin = new Thickness(1), HorizontalAlignment = System.Windows.HorizontalAlignment.Right };
            b2.Click += (s2, e2) =>
            {
                w.Close();
            };
            b2.SetValue(Grid.RowProperty, 1);
            g.Children.Add(b2);
            g.Children.Add(editor);
            Size size = new Size(380, 360);
            // Centres the 380x360 dialog on the main window. For a 1024x768 window the start is
            // (512-190, 384-180) = (322, 204).
            Point pointStart = new Point(Application.Current.MainWindow.ActualWidth / 2 - size.Width / 2, Application.Current.MainWindow.ActualHeight / 2 - size.Height / 2);
            w.Init(g, "Control Properties : " + fc.Name, pointStart, size);
            w.ShowDialog(null);
        }
        void b_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
        }
        /// <summary>
        /// Clears and rebuilds all three groups from the template, then redraws with the previously
        /// selected group.
        /// </summary>
        public void LoadActivities(FormTemplate template)
        {
            Groups.Clear();
            FormTemplate = template;
            ToolboxGroup tg = new ToolboxGroup();
            tg.Name = "Add Control";
            tg.DisplayName = "Add Control";
            tg.Tag = "ADD";
            Groups.Add(tg);
            // Type items carry only ControlType with no Control, so pressing one creates a new
            // FormControl.
            string[] cNames = ToolboxLoader.GetControlTypeNames();
            foreach (string item in cNames)
            {
                ToolboxItem i = new ToolboxItem();
                tg.Items.Add(i);
                i.Name = item;
                i.ControlType = item;
            }
            ToolboxGroup tgc = new ToolboxGroup();
            tgc.Name = "Hidden Controls";
            tgc.DisplayName = "Hidden Controls";
            tgc.Tag = "CONTROLS";
            Groups.Add(tgc);
            List<FormControl> CInH = new List<FormControl>();
            // Takes controls that are hidden or have no SectionId, skips those flagged NotSaved,
            // and sorts the rest with ControlNameComparer.
            foreach (FormControl fc in FormTemplate.Controls)
            {
                if (fc.IsHidden || string.IsNullOrEmpty(fc.SectionId))
                {
                    if (!fc.NotSaved)
                    {
                        CInH.Add(fc);
                    }
                }
            }
            CInH.Sort(new ControlNameComparer());
            foreach (FormControl item in CInH)
            {
                ToolboxItem i = new ToolboxItem();
                tgc.Items.Add(i);
                i.Name = item.Name;
                i.Control = item;
            }
            ToolboxGroup cig = new ToolboxGroup();
            cig.Name = "Unbound Fields";
            cig.DisplayName = "Unbound Fields";
            cig.Tag = "NEW";
            Groups.Add(cig);
            // NotSaved controls go into the "NEW" group in template order, unsorted. Because the
            // hidden group excludes them, no control appears in both groups.
            foreach (FormControl fc in FormTemplate.Controls)
            {
                if (fc.NotSaved)
                {
                    ToolboxItem i = new ToolboxItem();
                    cig.Items.Add(i);
                    i.Name = fc.Name;
                    i.Control = fc;
                }
            }
            FixToolbox(GroupToSelect);
        }
        void b_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            Border border = sender as Border;
            ToolboxItem item = border.Tag as ToolboxItem;
            DesignerControl dc = new DesignerControl();
            // An existing control is wrapped and made visible again; a type item builds a new
            // FormControl on the template's Controls collection. Label and Button types get
            // default display text.
            if (item.Control != null)
            {
                dc.Init(item.Control);
                item.Control.SetVisible(true);
            }
            else if (!string.IsNullOrEmpty(item.ControlType))
            {
                FormControl fc = new FormControl(FormTemplate.Controls);
                fc.ControlType = item.ControlType;
                if (fc.ControlType == "Label")
                    fc.Value = "Label1";
                else if (fc.ControlType == "Button")
                    fc.Value = "Button1";
                dc.Init(fc);
            }
            dc.Margin = new Thickness(5);
            // The dragged control starts at the pressed row's size.
            dc.Width = border.ActualWidth;
            dc.Height = border.ActualHeight;
            RunTimeDesigner Designer = DesignerInstance;
            // The press point inside the row, plus 3 pixels, keeps the control's corner at the
            // same spot relative to the cursor. For a mouse at (400,150) on the canvas and (20,10)
            // in the row, diff is (23,13) and the control is placed at (377,137).
            Point mouse = e.GetPosition(Designer.RootCanvas);
            Point diff = e.GetPosition(border);
            diff = new Point(diff.X + 3, diff.Y + 3);
            dc.SetValue(Canvas.LeftProperty, mouse.X - diff.X);
            dc.SetValue(Canvas.TopProperty, mouse.Y - diff.Y);
            // The designer keeps this offset while moving the control, so the control does not
            // jump under the cursor.
            Designer.DragOffset = diff;
            Designer.RootCanvas.Children.Add(dc);
            Designer.DraggedControl = dc;
            // Cleared because this drag starts from the toolbox rather than from a grid.
            Designer.DragSourceGrid = null;
        }
    }

    

}
