/*
 * Shows one form control on a runtime design surface as a WPF user control, with its caption, a
 * tooltip, a header highlight for selection and a row of image buttons. Assigning Control,
 * directly or through Init, raises change notifications for the bound text properties and follows
 * the control's own PropertyChanged to keep caption and tooltip current. Image button clicks are
 * marked handled and raised again as plain events, with this instance as sender, so a host can run
 * properties, wizard, colspan and rowspan actions. Header mouse down and up capture and release
 * the mouse and pass the original arguments on to the host. Hover animations for the buttons are
 * skipped while the owning designer has its format painter on.
 */
namespace BELRELIO.PowerForms.RunTimeDesign
{
    using System;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Documents;
    using System.Windows.Ink;
    using System.Windows.Input;
    using System.Windows.Media;
    using System.Windows.Media.Animation;
    using System.ComponentModel;
    using BELRELIO.PowerForms.Core;

    public partial class DesignerControl : UserControl, INotifyPropertyChanged
    {
        readonly Color CONTROL_NORMAL_BACK_COLOR = Color.FromArgb(255, 255, 255, 255);
        readonly Color CONTROL_SELECTED_BACK_COLOR = Color.FromArgb(255, 240, 240, 210);
        public event EventHandler PropertiesButtonClicked;
        public event EventHandler MoreColspanClicked;
        public event EventHandler LessColspanClicked;
        public event EventHandler WizardClicked;
        public event EventHandler MoreRowSpanClicked;
        public event EventHandler LessRowSpanClicked;

        /// <summary>
        /// Header gradient stop colors: selected goes from orange to pale yellow, and normal goes
        /// from near-white to white. IsSelected and Init apply them to HeaderStop1 and HeaderStop2.
        /// </summary>
        readonly Color HEADER_NORMAL_BACK_COLOR_1 = Color.FromArgb(255, 250, 250, 250);
        readonly Color HEADER_NORMAL_BACK_COLOR_2 = Color.FromArgb(255, 255, 255, 255);
        readonly Color HEADER_SELECTED_BACK_COLOR_1 = Color.FromArgb(255, 240, 160, 0);
        readonly Color HEADER_SELECTED_BACK_COLOR_2 = Color.FromArgb(255, 240, 240, 200);
        /// <summary>
        /// Read only for FormatPainterOn in the mouse enter and leave handlers. When it is null,
        /// the show and hide animations run as usual.
        /// </summary>
        internal RunTimeDesigner Designer;
        private FormControl _Control;
        public FormControl Control
        {
            get
            {
                return _Control;
            }
            set
            {
                _Control = value;
                // Hiding the script icon first means that assigning null, or a control without a
                // script, leaves the icon hidden.
                img_Script.Visibility = Visibility.Collapsed;
                OnPropertyChanged("Control");
                OnPropertyChanged("Caption");
                OnPropertyChanged("ControlTooltip");
                if (_Control != null)
                {
                    // Each assignment of a non-null control adds this handler. The handler raises
                    // Caption and ControlTooltip again and rebuilds the tooltip element, so edits
                    // to the control's name or value reach the hover text.
                    _Control.PropertyChanged += (s, e) =>
                        {
                            OnPropertyChanged("Caption");
                            OnPropertyChanged("ControlTooltip");
                            SetTooltip();
                        };
                    if (string.IsNullOrEmpty(_Control.ValueChangeScript))
                    {
                        img_Script.Visibility = Visibility.Collapsed;
                    }
                    else
                    {
                        ToolTipService.SetToolTip(img_Script, _Control.ValueChangeScript);
                        img_Script.Visibility = Visibility.Visible;
                    }
                }
            }
        }
        /// <summary>
        /// Builds a new wrapping TextBlock from ControlTooltip on each call. The tooltip is a
        /// snapshot, not a binding, so it has to be rebuilt whenever the control changes.
        /// </summary>
        private void SetTooltip()
        {
            TextBlock tt = new TextBlock()
            {
                FontFamily = new FontFamily("Tahoma"),
                TextWrapping = TextWrapping.Wrap,
                Text = this.ControlTooltip
            };
            this.SetValue(ToolTipService.ToolTipProperty, tt);
        }
        /// <summary>
        /// A label with a non-empty Value shows that value. Any other control shows its Name. For
        /// example, a label named lbl1 with Value "Total:" shows "Total:", while a textbox named
        /// Amount shows "Amount". The type is lowercased with Localizer.CI_US, so "Label" and
        /// "LABEL" both match.
        /// </summary>
        public string Caption
        {
            get
            {
                if (Control == null)
                {
                    return "";
                }
                string caption = Control.Name;
                if (Control.ControlType.ToLower(Localizer.CI_US) == "label" && !string.IsNullOrEmpty(Control.Value))
                {
                    return Control.Value;
                }
                else
                {
                    return caption;
                }
            }

        }
        /// <summary>
        /// Adds a non-empty Value in parentheses. For example, type TextBox with Value 5 gives
        /// "TextBox (5)". An empty Value leaves just the type.
        /// </summary>
        public string ControlType
        {
            get
            {
                if (Control == null)
                {
                    return "";
                }
                string type = Control.ControlType;
                if (!string.IsNullOrEmpty(Control.Value))
                {
                    type = type + string.Format(" ({0})", Control.Value);
                }
                return type;
            }
        }
        /// <summary>
        /// Two lines, caption then type. For the label above, that is "Total:" on the first line
        /// and "Label (Total:)" on the second.
        /// </summary>
        public string ControlTooltip
        {
            get
            {
                return string.Format("{0}\n{1}", Caption, ControlType);
            }
        }
        public event MouseButtonEventHandler ControlMouseDown;
        public event MouseButtonEventHandler ControlMouseUp;
        public DesignerControl()
        {
            InitializeComponent();
            // Bindings in the control's markup resolve against this instance's Caption,
            // ControlTooltip and related properties.
            DataContext = this;
        }
        bool _IsSelected;
        /// <summary>
        /// Changes only the header gradient colors and raises no PropertyChanged notification.
        /// </summary>
        public bool IsSelected
        {
            get
            {
                return _IsSelected;
            }
            set
            {
                _IsSelected = value;
                if (_IsSelected)
                {
                    HeaderStop1.Color = HEADER_SELECTED_BACK_COLOR_1;
                    HeaderStop2.Color = HEADER_SELECTED_BACK_COLOR_2;
                }
                else
                {
                    HeaderStop1.Color = HEADER_NORMAL_BACK_COLOR_1;
                    HeaderStop2.Color = HEADER_NORMAL_BACK_COLOR_2;
                }
            }
        }
        public void Init(FormControl c)
        {
            // Passes a size percentage of 100.
            Init(c, 100f);
        }
        public void Init(FormControl c, double sizePerc)
        {
            Control = c;
            // Applies the header colors for the current selection state, because assigning Control
            // does not touch them.
            HeaderStop1.Color = IsSelected ? HEADER_SELECTED_BACK_COLOR_1 : HEADER_NORMAL_BACK_COLOR_1;
            HeaderStop2.Color = IsSelected ? HEADER_SELECTED_BACK_COLOR_2 : HEADER_NORMAL_BACK_COLOR_2;

            SetTooltip();
            // Takes the form control's height only when it is above 20. Otherwise the designer
            // keeps its existing height.
            if (Control.Height > 20)
            {
                this.Height = Control.Height;
            }
            // Resets horizontal alignment to center before the label branch, since Init may run
            // again on the same instance. Labels can then override it.
            txt_Caption.HorizontalAlignment = System.Windows.HorizontalAlignment.Center;
            if (Control.ControlType.ToLower(Localizer.CI_US) == "label")
            {
                // Labels are drawn in blue and follow HAlignment left or right and VAlignment top
                // or bottom. Any other alignment value keeps the defaults.
                txt_Caption.Foreground = new SolidColorBrush(Colors.Blue);
                if (Control.HAlignment.ToLower(Localizer.CI_US) == "left")
                {
                    txt_Caption.HorizontalAlignment = System.Windows.HorizontalAlignment.Left;
                }
                else if (Control.HAlignment.ToLower(Localizer.CI_US) == "right")
                {
                    txt_Caption.HorizontalAlignment = System.Windows.HorizontalAlignment.Right;
                }
                if (Control.VAlignment.ToLower(Localizer.CI_US) == "top")
                {
                    txt_Caption.VerticalAlignment = System.Windows.VerticalAlignment.Top;
                }
                else if (Control.VAlignment.ToLower(Localizer.CI_US) == "bottom")
                {
                    txt_Caption.VerticalAlignment = System.Windows.VerticalAlignment.Bottom;
                }
            }
            else
            {
                txt_Caption.Foreground = new SolidColorBrush(Colors.Black);
            }
            // Bold marks a control that has a TargetFieldName.
            if (!string.IsNullOrEmpty(Control.TargetFieldName))
            {
                txt_Caption.FontWeight = FontWeights.Bold;
            }
            else
            {
                txt_Caption.FontWeight = FontWeights.Normal;
            }
        }

        private void img_Properties_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Marking the event handled stops the click from routing up to parent elements that
            // start selection or dragging.
            e.Handled = true;
            if (PropertiesButtonClicked != null)
            {
                // Subscribers get this instance as sender and null event args, so they must not
                // read the args.
                PropertiesButtonClicked(this, null);
            }
        }
        public event PropertyChangedEventHandler PropertyChanged;

        private void OnPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this,
                    new PropertyChangedEventArgs(propertyName));
            }
        }

        private void img_MoreColspan_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            e.Handled = true;
            if (MoreColspanClicked != null)
            {
                MoreColspanClicked(this, null);
            }
        }

        private void img_LessColspan_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            e.Handled = true;
            if (LessColspanClicked != null)
            {
                LessColspanClicked(this, null);
            }
        }

        private void LayoutRoot_MouseEnter(object sender, MouseEventArgs e)
        {
            // With the format painter on, the buttons are hidden at once by setting zero opacity
            // instead of running the show storyboard. Leaving the control then only clears the
            // button border.
            if (Designer != null && Designer.FormatPainterOn)
            {
                img_LessColspan.Opacity = 0;
                img_LessRowSpan.Opacity = 0;
                img_MoreColspan.Opacity = 0;
                img_MoreRowSpan.Opacity = 0;
                brd_ImageButtons.Opacity = 0;
            }
            else
            {
                ((System.Windows.Media.Animation.Storyboard)Resources["story_ColspanButtonsShow"]).Begin(this);
            }
        }

        private void LayoutRoot_MouseLeave(object sender, MouseEventArgs e)
        {
            if (Designer != null && Designer.FormatPainterOn)
            {
                brd_ImageButtons.Opacity = 0;
            }
            else
            {
                ((System.Windows.Media.Animation.Storyboard)Resources["story_ColspanButtonsHide"]).Begin(this);
            }
        }

        private void img_Wizard_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            e.Handled = true;
            if (WizardClicked != null)
            {
                WizardClicked(this, null);
            }
        }

        private void img_LessRowSpan_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            e.Handled = true;
            if (LessRowSpanClicked != null)
            {
                LessRowSpanClicked(this, null);
            }
        }

        private void img_MoreRowSpan_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            e.Handled = true;
            if (MoreRowSpanClicked != null)
            {
                MoreRowSpanClicked(this, null);
            }
        }

        /// <summary>
        /// Swallows left clicks on the outer border so they go no further up the tree.
        /// </summary>
        private void OutBorder_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            e.Handled = true;
        }

        Point DragOffset = new Point(0, 0);
        private void brd_Header_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Capturing the mouse makes the matching button-up reach the header even if the
            // pointer leaves it during a drag. The button-up handler releases the capture before
            // forwarding ControlMouseUp.
            brd_Header.CaptureMouse();
            if (ControlMouseDown != null)
            {
                ControlMouseDown(this, e);
            }
        }

        private void brd_Header_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            brd_Header.ReleaseMouseCapture();
            if (ControlMouseUp != null)
            {
                ControlMouseUp(this, e);
            }
        }
    }
}
