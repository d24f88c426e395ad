/*
 * Hosts a child element inside a Popup placed relative to the main window, with a header that
 * drags the popup, a resizer that sets its size from the pointer, and an optional help link, icon
 * and footer. Init must run before Show, ShowDialog or Close, because it creates the popup they
 * use. ShowDialog also lays a translucent Canvas over the main window's root Grid and may disable
 * a parent dialog. Close undoes both and raises DialogClosed. The static ShowErrorMessageBox wraps
 * an error form in a centred modal dialog.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Controls.Primitives;
using BELRELIO.PowerForms.Core;

namespace BELRELIO.PowerForms.Controls {
	public partial class DialogWindow : UserControl {
		Popup popup = null;
		FrameworkElement popupChild = null;
		double mouseX = 0;
		double mouseY = 0;
		bool mouseCaptured = false;
		bool Resizing = false;
		Point ResizeInitialPos;
		public Size PopupSize;
		public Point PopupOffset;
		public string HelpFileURL;
		public static Canvas CurrentBlocker;
		/// <summary>
		/// Static, so the SizeChanged handler on the root Grid is attached once for all dialogs;
		/// that one handler resizes every tagged blocker.
		/// </summary>
		public static bool RootSizeChangeEventSet;
		public bool CloseOnBackgroundClick { get; set; }
		DialogWindow parentWindow;
		public bool ShowHeader {
			// A zero-height row counts as hidden, and an Auto row as shown.
			get { return row_Header.Height.Value != 0; }
			set { row_Header.Height = value ? new GridLength(1, GridUnitType.Auto) : new GridLength(0); }
		}
		public bool ShowFooter {
			get { return row_Footer.Height.Value != 0; }
			set { row_Footer.Height = value ? new GridLength(1, GridUnitType.Auto) : new GridLength(0); }
		}
		public bool ShowCloseButton {
			get { return img_Close.Visibility == Visibility.Visible; }
			set { img_Close.Visibility = value ? Visibility.Visible : Visibility.Collapsed; }
		}
		public DialogWindow() {
			InitializeComponent();
			// Only the header starts a drag, but move and release are handled on the whole
			// control, which holds mouse capture while dragging.
			brd_Header.MouseLeftButtonDown += DialogWindow_MouseLeftButtonDown;
			MouseLeftButtonUp += new MouseButtonEventHandler(DialogWindow_MouseLeftButtonUp);
			MouseMove += new MouseEventHandler(DialogWindow_MouseMove);
		}
		/// <summary>
		/// Gives LayoutRoot and the popup the same size and offsets the popup by pos from the main
		/// window's top-left corner; the child goes into row 1, between the header and footer rows.
		/// </summary>
		public void Init(FrameworkElement child, string header, Point pos, Size size) {
			// Help is hidden here and shown only by the overload that receives a URL.
			this.img_Help.Visibility = Visibility.Collapsed;
			popupChild = child;
			LayoutRoot.Width = size.Width;
			LayoutRoot.Height = size.Height;
			lbl_Header.Text = header;
			popup = new Popup();
			popup.PlacementTarget = Application.Current.MainWindow;
			popup.Placement = PlacementMode.Relative;
			popup.Child = this;
			popup.VerticalOffset = pos.Y;
			popup.HorizontalOffset = pos.X;
			popup.Width = size.Width;
			popup.Height = size.Height;
			LayoutRoot.Children.Add(child);
			child.SetValue(Grid.RowProperty, 1);
			child.SetValue(Grid.ColumnProperty, 0);
			child.Margin = new Thickness(3, 3, 3, 3);
			child.HorizontalAlignment = HorizontalAlignment.Stretch;
			child.VerticalAlignment = VerticalAlignment.Stretch;
			PopupSize = new Size(popup.Width, popup.Height);
		}
		public void Init(FrameworkElement child, string header, Point pos, Size size, string help_file_url, string Icon, string FooterText) {
			Init(child, header, pos, size);
			if (!string.IsNullOrEmpty(help_file_url)) {
				HelpFileURL = help_file_url;
				img_Help.Visibility = Visibility.Visible;
			}
			if (!string.IsNullOrEmpty(Icon)) {
				try {
					// If the icon fails to load, an error box is shown and the method returns, so
					// FooterText is not applied.
					Uri imgUri = new Uri(Icon, UriKind.Relative);
					this.img_Icon.Source = new System.Windows.Media.Imaging.BitmapImage(imgUri) as ImageSource;
				} catch (Exception ex) {
					ShowErrorMessageBox(ex.Message, "", Localizer.Instance.GetTranslation("Generic_Error"), false);
					return;
				}
			}
			if (!string.IsNullOrEmpty(FooterText)) {
				this.FooterText.Text = FooterText;
			}
		}
		public void Show() {
			popup.IsOpen = true;
		}
		public void ShowDialog(DialogWindow parent = null) {
			parentWindow = parent;
			// ShowDialog needs the root visual (the main window's Content) to be a UserControl whose
			// Content is a Grid. A bare one is created only when nothing has been set yet.
			if (System.Windows.Application.Current.MainWindow.Content == null) {
				UserControl uc = new UserControl();
				Grid g = new Grid();
				uc.Content = g;
				System.Windows.Application.Current.MainWindow.Content = uc;
			}
			// Both casts assume the main window's Content is a UserControl that wraps a Grid.
			var root = (((System.Windows.Application.Current.MainWindow.Content as UserControl).Content) as Grid);
			//	  Blocker part
			this.blocker = new Canvas();
			if (CloseOnBackgroundClick) {
				this.blocker.MouseLeftButtonDown += (s, e) => {
					this.Close();
				};
			}
			// Alpha 100 of 255 gives a semi-transparent grey veil over the main window.
			this.blocker.Background = new SolidColorBrush(Color.FromArgb(100, 100, 100, 100));
			this.blocker.Width = root.ActualWidth;
			this.blocker.Height = root.ActualHeight;
			this.blocker.SetValue(Canvas.LeftProperty, 0d);
			this.blocker.SetValue(Canvas.TopProperty, 0d);
			// Spanning 100 rows and columns covers the whole root grid for any layout with up to
			// that many.
			this.blocker.SetValue(Grid.ColumnSpanProperty, 100);
			this.blocker.SetValue(Grid.RowSpanProperty, 100);
			this.blocker.Tag = "BLOCKER";
			root.Children.Add(this.blocker);
			if (!RootSizeChangeEventSet) {
				root.SizeChanged += (s, e) => {
					// Every child is checked, so the blockers of stacked dialogs all follow the
					// window size.
					foreach (var child in root.Children) {
						if (child is Canvas && (child as Canvas).Tag == "BLOCKER") {
							var canvas = (child as Canvas);
							canvas.Width = root.ActualWidth;
							canvas.Height = root.ActualHeight;
							canvas.SetValue(Canvas.LeftProperty, 0d);
							canvas.SetValue(Canvas.TopProperty, 0d);
							canvas.SetValue(Grid.ColumnSpanProperty, 100);
							canvas.SetValue(Grid.RowSpanProperty, 100);
						}
					}
				};
				RootSizeChangeEventSet = true;
			}
			//	  End
			if (parentWindow != null) {
				// The parent stays disabled until this dialog's Close runs.
				parentWindow.IsEnabled = false;
			}
			popup.IsOpen = true;
		}
		public event EventHandler DialogClosed;
		public void Close() {
			// The blocker is null when the dialog was opened with Show, so Close serves both ways
			// of opening.
			if (this.blocker != null) {
				var root = (((System.Windows.Application.Current.MainWindow.Content as UserControl).Content) as Grid);
				root.Children.Remove(this.blocker);
			}
			if (parentWindow != null) {
				parentWindow.IsEnabled = true;
			}
			popup.IsOpen = false;
			if (DialogClosed != null) {
				DialogClosed(this, null);
			}
		}
		void DialogWindow_MouseMove(object sender, MouseEventArgs e) {
			if (mouseCaptured) {
				// Moves by the change since the last event, then clamps between 0 and the window
				// size minus the child size; for example, an 800-wide window and a 300-wide child
				// keep HorizontalOffset within 0 to 500.
				double deltaY = e.GetPosition(null).Y - mouseY;
				double deltaX = e.GetPosition(null).X - mouseX;
				popup.VerticalOffset += deltaY;
				popup.HorizontalOffset += deltaX;
				if (popup.VerticalOffset < 0) {
					popup.VerticalOffset = 0;
				}
				if (popup.HorizontalOffset < 0) {
					popup.HorizontalOffset = 0;
				}
				double bh = Application.Current.MainWindow.ActualHeight - popupChild.ActualHeight;
				if (popup.VerticalOffset > bh) {
					popup.VerticalOffset = bh;
				}
				double bw = Application.Current.MainWindow.ActualWidth - popupChild.ActualWidth;
				if (popup.HorizontalOffset > bw) {
					popup.HorizontalOffset = bw;
				}
				// Stores the current point so the next move applies only the new change.
				mouseY = e.GetPosition(null).Y;
				mouseX = e.GetPosition(null).X;
				PopupOffset = new Point(popup.HorizontalOffset, popup.VerticalOffset);
			} else if (Resizing) {
				// The new size is the pointer position minus the popup's top-left corner, saved
				// when the resizer was pressed. A popup at (100,50) with the pointer at (500,350)
				// becomes 400x300.
				double y = e.GetPosition(null).Y;
				double x = e.GetPosition(null).X;
				double deltaW = x - ResizeInitialPos.X;
				double deltaH = y - ResizeInitialPos.Y;
				// Moves that leave the pointer above or left of the popup origin are ignored.
				if (deltaW > 0 && deltaH > 0) {
					LayoutRoot.Width = deltaW;
					LayoutRoot.Height = deltaH;
					UpdateLayout();
					PopupSize = new Size(deltaW, deltaH);
				}
			}
		}
		void DialogWindow_MouseLeftButtonUp(object sender, MouseButtonEventArgs e) {
			e.Handled = true;
			// Ends both drag and resize, and shows the child again, since a resize hides it.
			ReleaseMouseCapture();
			mouseCaptured = false;
			mouseY = 0;
			mouseX = 0;
			Resizing = false;
			popupChild.Visibility = Visibility.Visible;
		}
		void DialogWindow_MouseLeftButtonDown(object sender, MouseButtonEventArgs e) {
			CaptureMouse();
			mouseCaptured = true;
			mouseY = e.GetPosition(null).Y;
			mouseX = e.GetPosition(null).X;
		}
		private void bt_OK_Click(object sender, RoutedEventArgs e) {
			Close();
		}
		private void bt_Cancel_Click(object sender, RoutedEventArgs e) {
			Close();
		}
		private void img_Close_MouseLeftButtonDown(object sender, MouseButtonEventArgs e) { }
		private void img_Resizer_MouseLeftButtonDown(object sender, MouseButtonEventArgs e) {
			e.Handled = true;
			CaptureMouse();
			Resizing = true;
			// Stores the popup origin, not the pointer position, so the sizes above are measured
			// from the corner.
			ResizeInitialPos = new Point(popup.HorizontalOffset, popup.VerticalOffset);
			// The child is hidden while resizing and becomes visible again on button release.
			popupChild.Visibility = Visibility.Collapsed;
		}
		private void img_Close_MouseLeftButtonUp(object sender, MouseButtonEventArgs e) {
			Close();
		}
		private void img_Help_MouseLeftButtonUp(object sender, MouseButtonEventArgs e) {
			// Opens HelpFileURL in a separate window with fixed size and features.
			BELRELIO.PowerForms.Lib.Utils.OpenHtmlWindow(HelpFileURL, "Help", "width=820, height=730, scrollbars=yes, resizable=yes");
		}
		Canvas blocker;
		public static void ShowErrorMessageBox(string msg, string details, string header, bool RTL = false) {
			// Tahoma at 11 is the default font when the caller passes none.
			var fontFamily = new System.Windows.Media.FontFamily("Tahoma");
			double fontSize = 11d;
			ShowErrorMessageBox(msg, details, header, fontFamily, fontSize, RTL);
		}
		public static void ShowErrorMessageBox(string msg, string details, string header, System.Windows.Media.FontFamily fontFamily, double fontSize, bool RTL = false) {
			var x = new ErrorMessageForm();
			if (RTL) {
				x.FlowDirection = FlowDirection.RightToLeft;
			}
			x.Init(msg, details);
			var msgForm = new DialogWindow();
			msgForm.FontFamily = fontFamily;
			msgForm.FontSize = fontSize;
			var size = new Size(300, 330);
			// Centres the box: a 1000x800 main window gives a position of (350,235) for the
			// 300x330 box.
			var pos = new Point((Application.Current.MainWindow.ActualWidth / 2d) - (size.Width / 2d), (Application.Current.MainWindow.ActualHeight / 2d) - (size.Height / 2d));
			msgForm.Init(x, header, pos, size);
			// The form's close event is the only path that closes this box.
			x.CloseClicked += (s2, e2) => {
				msgForm.Close();
			};
			// No parent is passed, so no other dialog is disabled while the error shows.
			msgForm.ShowDialog();
		}
	}
}
