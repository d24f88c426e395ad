using System.Windows.Controls;
using System.Xml.Linq;

namespace BELRELIO.PowerForms
{
    /// <summary>
    /// Shows an XML text read-only, indented when it parses as XML and as given otherwise.
    /// </summary>
    public partial class XMLViewForm : UserControl
    {
        public XMLViewForm()
        {
            InitializeComponent();
        }

        public void Init(string xml)
        {
            try
            {
                txt_XML.Text = XElement.Parse(xml).ToString();
            }
            catch
            {
                txt_XML.Text = xml;
            }
        }
    }
}
