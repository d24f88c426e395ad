/*
 * Lets the user edit a text in a text box. Init only fills the box. OK copies the box text into
 * Content and raises OKClicked. Close clears Content and raises CloseClicked, so Content holds
 * edited text only after OK.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;

namespace BELRELIO.PowerForms.Controls
{
	public partial class TextEditForm : UserControl
	{
		public TextEditForm()
		{
			// Required to initialize variables
			InitializeComponent();
		}
		public event EventHandler CloseClicked;
		public event EventHandler OKClicked;

		public string Content { get; set; }

		public void Init(string content)
		{
			this.txt_Content.Text = content;
		}
		public void SetFontFamily(string family)
		{
			this.txt_Content.FontFamily = new FontFamily(family);
		}

		private void bt_OK_Click(object sender, RoutedEventArgs e)
		{
			this.Content = this.txt_Content.Text;
			if(this.OKClicked != null)
				this.OKClicked(this, null);
		}

		private void bt_Close_Click(object sender, RoutedEventArgs e)
		{
			// Handlers of CloseClicked read an empty string here, never a result left from an
			// earlier OK.
			this.Content = "";
			if(this.CloseClicked != null)
				this.CloseClicked(this, null);
		}

		private void txt_Content_KeyUp(object sender, System.Windows.Input.KeyEventArgs e)
		{

		}

		private void txt_Content_KeyDown(object sender, System.Windows.Input.KeyEventArgs e)
		{
			if(e.Key == Key.Tab)
			{
				// Replaces the selection with two tab characters. Marking the key handled keeps
				// Tab from moving focus out of the box.
				txt_Content.SelectedText = "\t\t";
				e.Handled = true;
			}
		}
	}
}
