// Stand-in for Silverlight's System.Windows.Controls.SaveFileDialog, over WPF's Microsoft.Win32.SaveFileDialog.
using System.IO;

namespace System.Windows.Controls
{
    public sealed class SaveFileDialog
    {
        readonly Microsoft.Win32.SaveFileDialog dialog = new Microsoft.Win32.SaveFileDialog();

        public string DefaultExt
        {
            get { return dialog.DefaultExt; }
            set { dialog.DefaultExt = value; }
        }

        public string Filter
        {
            get { return dialog.Filter; }
            set { dialog.Filter = value; }
        }

        public int FilterIndex
        {
            get { return dialog.FilterIndex; }
            set { dialog.FilterIndex = value; }
        }

        public string SafeFileName
        {
            get { return dialog.SafeFileName; }
        }

        /// <summary>
        /// Shows from any call; Silverlight throws unless a user-initiated event made the call.
        /// </summary>
        public bool? ShowDialog()
        {
            return dialog.ShowDialog();
        }

        public Stream OpenFile()
        {
            return dialog.OpenFile();
        }
    }
}
