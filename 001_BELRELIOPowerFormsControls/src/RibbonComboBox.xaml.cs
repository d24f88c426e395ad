using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Media.Imaging;
 

namespace BELRELIO.PowerForms.Controls
{
		/// <summary>
		/// A control that allows the user to choose from a list of items LIKE ribbonbutton
		/// </summary>
        public partial class RibbonComboBox : UserControl
        {
                public RibbonComboBox()
                {
                        InitializeComponent();
                }

				/// <summary>
				/// This backing delegate lets cmb_Combo_SelectionChanged raise the public event.
				/// </summary>
				event EventHandler _SelectionChanged;
				/// <summary>
				///<para>Occurs when the selected item changes</para>
				/// </summary>
				public event EventHandler SelectionChanged 
				{
					add { _SelectionChanged += value; }
					remove { _SelectionChanged -= value; }
				}

				/// <summary>
				/// <para>Gets or sets the size of the font for the control's label text</para>
				/// </summary>
				public double LabelFontSize
				{
						get
						{
								return Label.FontSize;
						}
						set
						{
								Label.FontSize = value;
						}
				}

				/// <summary>
				/// <para>Gets or sets the control's label to the specified string value</para>
				/// </summary>
				public string LabelText
				{
						get
						{
								return Label.Text;
						}
						set
						{
								Label.Text = value;
						}
				}

				/// <summary>
				/// <para>Gets or sets the control's icon image</para>
				/// </summary>
				public ImageSource IconImage
				{
						get
						{
								return Image.Source;
						}
						set
						{
								Image.Source = value;
						}
				}

				string _IconImageName = "";
				/// <summary>
				/// <para>Gets or sets the control's icon image to the specified image url</para>
				/// </summary>
				public string IconImageName
				{
						get
						{
								return _IconImageName;
						}
						set
						{
							_IconImageName = value;
							// A null or empty name is stored but leaves the current image as it
							// is.
							if (!string.IsNullOrEmpty(value))
								{
									// A malformed URI throws here; it is logged and the previous
									// image stays.
									try
									{
										BitmapImage b = new BitmapImage(new Uri(value, UriKind.RelativeOrAbsolute));
										Image.Source = b;
									}
									catch (Exception ex)
									{
										BELRELIO.PowerForms.Lib.Logger.Log("RibbonButton : " + ex.Message);
									} 
								}
						}
				}


				/// <summary>
				/// Normal colours start transparent to match the XAML stops. Their setters repaint
				/// at once, while hover colours apply on the next MouseEnter.
				/// </summary>
				Color _GradientStartNormal = Colors.Transparent;
				public Color GradientStartNormal
				{
						get
						{
								return _GradientStartNormal;
						}
						set
						{
								_GradientStartNormal = value;
								stop1.Color = value;
						}
				}

				Color _GradientEndNormal = Colors.Transparent;
				public Color GradientEndNormal
				{
						get
						{
								return _GradientEndNormal;
						}
						set
						{
								_GradientEndNormal = value;
								stop2.Color = value;
						}
				}

				Color _GradientStartHover = Colors.White ; 
				public Color GradientStartHover
				{
						get
						{
								return _GradientStartHover;
						}
						set
						{
								_GradientStartHover = value;
						}
				}

				/// <summary>
				/// Alpha 0xe1 is 225 of 255, about 88% opaque.
				/// </summary>
				Color _GradientEndHover = Color.FromArgb( 0xe1, 200, 220, 240 );
				public Color GradientEndHover
				{
						get
						{
								return _GradientEndHover;
						}
						set
						{
								_GradientEndHover = value;
						}
				}


				Color _GradientStartPressed = Colors.White;
						
				public Color GradientStartPressed
				{
						get
						{
								return _GradientStartPressed;
						}
						set
						{
								_GradientStartPressed = value;
						}
				}

				Color _GradientEndPressed = Color.FromArgb( 0xe1, 150, 170, 190);

				public Color GradientEndPressed
				{
						get
						{
								return _GradientEndPressed;
						}
						set
						{
								_GradientEndPressed = value;
						}
				}

			/// <summary>
			/// <para>Mouse enter event handler for the control</para>
			/// </summary>
				void Border_MouseEnter( object sender, System.Windows.Input.MouseEventArgs e )
				{
						// Capture keeps mouse events routed to this control while the pointer is
						// over it. It is released in Border_MouseLeave.
						this.CaptureMouse();
						// The border colour only shows while hovered, because thickness is 0
						// otherwise.
						this.ButtonBorder.BorderThickness = new Thickness( 1 );
						// stop1 is the top of the vertical gradient (offset 0) and stop2 the
						// bottom (offset 1).
						stop1.Color = GradientStartHover;
						stop2.Color = GradientEndHover;
				}

			/// <summary>
			/// <para>Mouse leave event handler for the control</para>
			/// </summary>
				void Border_MouseLeave( object sender, System.Windows.Input.MouseEventArgs e )
				{
						this.ButtonBorder.BorderThickness = new Thickness( 0 );
						stop1.Color = GradientStartNormal;
						stop2.Color = GradientEndNormal;
						this.ReleaseMouseCapture();
				}

				/// <summary>
				/// Gives the same visual reset as MouseLeave but does not touch mouse capture.
				/// </summary>
				public void Reset()
				{
						ButtonBorder.BorderThickness = new Thickness( 0 );
						stop1.Color = GradientStartNormal;
						stop2.Color = GradientEndNormal;
				}

			/// <summary>
			/// <para>Sets the items collection for the combobox</para>
			/// </summary>
				public void Init(System.Collections.IEnumerable datasource)
				{
					cmb_Combo.ItemsSource = datasource;
				}

			/// <summary>
			/// <para>Gets or sets the SelectedItem of the combobox</para>
			/// </summary>
				public object SelectedItem { 
					get{
						return cmb_Combo.SelectedItem;
					}
					set{
						cmb_Combo.SelectedItem=value;
						}
					}

				private void cmb_Combo_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
				{
					// Handlers get this control as sender and null args, so they must read
					// SelectedItem instead of the event arguments.
					if (_SelectionChanged!=null)
					 _SelectionChanged(this, null);
				}
        }
}
