/*
 * Hosts one form section in a bordered container with a header strip, styled from a FormSection
 * model. Init must run first: it puts the single content element inside Border, links a
 * SectionGrid back to this control, and sets header text, borders, colours and corner radius
 * before applying the model's collapsed state. The IsCollapsed setter and RestoreLayout read
 * Section, so they depend on Init having assigned it. Header and properties-icon presses are
 * passed on through public events with this control as sender.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Controls;
using BELRELIO.PowerForms.Lib;

namespace BELRELIO.PowerForms
{
	/// <summary>
	/// Represents the base class for all section container controls
	/// a section contains only one content element [grid]
	/// the section itself contains the header - border for the section
	/// </summary>
	public partial class FormSectionControl : UserControl
	{
		/// <summary>
		/// Model this control is drawn from; it is assigned in Init and read by every later layout
		/// step.
		/// </summary>
		public FormSection Section;
		/// <summary>
		/// we use this event handler to support drag functionality for the sections
		/// </summary>
		public event MouseButtonEventHandler sectionMouseDown;
		public event MouseButtonEventHandler SectionMouseUp;
        public event MouseButtonEventHandler PropertiesClicked;
		Thickness borderThickness = new Thickness(0);
		Color BackColor = Colors.Transparent;

		public FormSectionControl()
		{
			// Required to initialize variables
			InitializeComponent();

		}

		bool _IsCollapsed;
		/// <summary>
		/// Collapsing shrinks the control to a fixed height of 24, removes border and background,
		/// and swaps the collapse button for the expand button; expanding swaps them back and
		/// rebuilds the look through RestoreLayout.
		/// </summary>
		public bool IsCollapsed { get {return _IsCollapsed;}
			set 
			{ 
				_IsCollapsed = value;
				// The value is stored even when the section cannot collapse, but the layout is
				// left alone; Init hides both buttons in that case.
				if (!Section.Collapsing)
					return;
				
				if (_IsCollapsed) {
					bt_Collapse.Visibility = System.Windows.Visibility.Collapsed;
					bt_Expand.Visibility = System.Windows.Visibility.Visible;
					Height = 24;                  
					borderThickness = Border.BorderThickness;
					Border.BorderThickness = new Thickness(0);
					Border.Background = new SolidColorBrush(Colors.Transparent);
				}
				else {
					bt_Collapse.Visibility = System.Windows.Visibility.Visible;
					bt_Expand.Visibility = System.Windows.Visibility.Collapsed;
					RestoreLayout();                
				}
			}
		}

        /// <summary>
        /// Height NaN returns the control to automatic sizing, and border width and background are
        /// taken again from the model, with Colors.Transparent passed to GetColor as the fallback.
        /// </summary>
        private void RestoreLayout()
        {
            Height = double.NaN;
            Border.BorderThickness = new Thickness(Section.BorderWidth);
            Border.Background = new SolidColorBrush(Utils.GetColor(Section.BackColor, Colors.Transparent));
        }

		bool _IsDesignerSelected;
		public bool IsDesignerSelected {
			get { return _IsDesignerSelected;}
			set {
				_IsDesignerSelected = value; 
				if (value)
					brd_Header.Background = new SolidColorBrush(Colors.Orange);
				else
                    brd_Header.Background = new SolidColorBrush(Colors.White);
			}
		}

		/// <summary>
		/// called when we load this control into runtime for the first time
		/// </summary>
		/// <param name="content">the only content child that we should have on this control.</param>
		public void Init(FrameworkElement content, FormSection section, bool designMode)
		{
			// set the content of the control to the passed content  
			Border.Child = content;
			// Section is set before RestoreLayout and IsCollapsed below, because both read it.
			Section = section;
			content.Margin = new Thickness(6);

			// The content is expected to be a SectionGrid, which gets a reference back to this
			// control.
			var sg = content as SectionGrid;
			sg.SectionControl = this;

            if (designMode)
            {
                img_Properties.Visibility = Visibility.Visible;
            }

			brd_Header.BorderThickness = new Thickness(0);
			Border.BorderThickness = new Thickness(0);

            RestoreLayout();
            // An empty header hides the label at run time but shows it as [Untitled] in design
            // mode; a non-empty header is shown as given.
            if (string.IsNullOrEmpty(Section.Header))
            {
                lbl_Header.Visibility = System.Windows.Visibility.Collapsed;
                lbl_Header.Text = Section.Header;
                if (designMode)
                {
                    lbl_Header.Visibility = System.Windows.Visibility.Visible;
                    if (string.IsNullOrEmpty(Section.Header))
                        lbl_Header.Text = "[Untitled]";
                }
            }
            else
            {
                lbl_Header.Visibility = System.Windows.Visibility.Visible;
                lbl_Header.Text = Section.Header;
                if (designMode && string.IsNullOrEmpty(Section.Header))
                    lbl_Header.Text = "[Untitled]";
            }
			// With ShowBorder the body takes the model's width, and the header is outlined in the
			// border colour only when it has text; without it, design mode still draws a black
			// header outline of width 1.
			if (Section.ShowBorder) {
				Border.BorderThickness = new Thickness(Section.BorderWidth);
				if (!string.IsNullOrEmpty(section.Header))
                {
                    brd_Header.BorderBrush = new SolidColorBrush(Utils.GetColor(section.BorderColor, Colors.Transparent));
					brd_Header.BorderThickness = new Thickness(Section.BorderWidth);
				}
			}
			else {
				Border.BorderThickness = new Thickness(0);
				if (designMode) {
					brd_Header.BorderBrush = new SolidColorBrush(Colors.Black);
					brd_Header.BorderThickness = new Thickness(1);
				}
			}
			Border.CornerRadius = new CornerRadius((double)section.CornerRadius);
            Border.Background = new SolidColorBrush(Utils.GetColor(section.BackColor, Colors.Transparent));
			Border.BorderBrush = new SolidColorBrush(Utils.GetColor(section.BorderColor, Colors.Transparent));
			// A section with a back colour, no border and a header gets a header outline of width
			// 1 in the back colour.
			if (section.BackColor != "" && !section.ShowBorder && !string.IsNullOrEmpty(section.Header)) {
				brd_Header.BorderBrush = new SolidColorBrush(Utils.GetColor(section.BackColor, Colors.Transparent));
				brd_Header.BorderThickness = new Thickness(1);
			}

			// Applied last so a collapsed state overrides the border and background just set.
			IsCollapsed = Section.IsCollapsed;
			// The setter returned early when Collapsing is false, so both buttons are hidden here.
			if (!Section.Collapsing) {
				bt_Collapse.Visibility = System.Windows.Visibility.Collapsed;
				bt_Expand.Visibility = System.Windows.Visibility.Collapsed;
			}
		}

		/// <summary>
		/// we don't need this anymore, because we have the header :)
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void LayoutRoot_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
		{
			
		}

		/// <summary>
		/// we don't need this anymore, because we have the header :)
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void LayoutRoot_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
		{
			
		}

		private void brd_Header_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
		{
			if (sectionMouseDown != null)
				sectionMouseDown(this, e);

		}

		private void brd_Header_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
		{
			if (SectionMouseUp != null)
				SectionMouseUp(this, e);

		}

        private void img_Properties_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Marked handled before raising PropertiesClicked so the press stops bubbling to
            // parent elements.
            e.Handled = true;
            if (PropertiesClicked != null)
                PropertiesClicked(this, e);
        }

        /// <summary>
        /// Both buttons mark the press handled so it stops bubbling to parent elements.
        /// </summary>
        private void bt_Collapse_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            IsCollapsed = true;
            e.Handled = true;
        }

        private void bt_Expand_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            IsCollapsed = false;
            e.Handled = true;
        }


	}
}
