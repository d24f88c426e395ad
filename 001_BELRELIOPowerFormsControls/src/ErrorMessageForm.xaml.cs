/*
 * Shows an error message with an optional details button that opens the details text in a separate
 * HTML window, and raises CloseClicked from the close button. Init fills the message and, when
 * details are null or empty, hides the details button and centers the close button.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;
using BELRELIO.PowerForms.Lib;

namespace BELRELIO.PowerForms.Controls
{
	public partial class ErrorMessageForm : UserControl
	{
		public event EventHandler CloseClicked;
		string DetailsMessage;

		public ErrorMessageForm()
		{
			// Required to initialize variables
			InitializeComponent();
		}
		
		public void Init(string message, string details)
		{
			this.DetailsMessage = details;
			this.lbl_Message.Text = message;
			if(string.IsNullOrEmpty(details))
			{
				this.bt_Details.Visibility = Visibility.Collapsed;
				this.bt_Close.HorizontalAlignment = HorizontalAlignment.Center;
			}
		}

		private void bt_Details_Click(object sender, RoutedEventArgs e)
		{
			Utils.OpenHtmlWindowWithContent(DetailsMessage, "BELRELIO_Details", "width=800, height=600, resizable=yes, scrollbars=yes", LibrarySettings.ServerUrl);
		}

		private void bt_Close_Click(object sender, RoutedEventArgs e)
		{
			// The event passes null instead of EventArgs, so handlers must not read its arguments.
			if(this.CloseClicked != null)
				this.CloseClicked(this, null);
		}
	}
}
