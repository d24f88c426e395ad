// Stand-in for the XAML namespaces of the Silverlight SDK (sdk:DataGrid, sdk:TabControl, ...) and Toolkit (toolkit:BusyIndicator),
// and for HyperlinkButton in the default presentation namespace. The SDK controls are WPF's own, forwarded from here.
using System.Runtime.CompilerServices;
using System.Windows.Controls;
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://schemas.microsoft.com/winfx/2006/xaml/presentation", "System.Windows.Controls")]
[assembly: XmlnsDefinition("http://schemas.microsoft.com/winfx/2006/xaml/presentation/sdk", "System.Windows.Controls")]
[assembly: XmlnsDefinition("http://schemas.microsoft.com/winfx/2006/xaml/presentation/toolkit", "System.Windows.Controls")]
[assembly: TypeForwardedTo(typeof(DataGrid))]
[assembly: TypeForwardedTo(typeof(DataGridTextColumn))]
[assembly: TypeForwardedTo(typeof(TabControl))]
[assembly: TypeForwardedTo(typeof(TabItem))]
