/*
 * Exports the rows of a DataGrid to a user-chosen file, either as CSV or as an Excel XML
 * spreadsheet, depending on the saved file's extension. Export asks for a file and builds an
 * optional header row from the visible columns. It then walks ItemsSource and, for each visible
 * column, finds the column's binding, reads the named property of the row by reflection and
 * applies the binding's converter. A bound column gives its binding directly; a template column
 * gives the Text binding of an element in its cell template. FormatField turns each value into a
 * quoted CSV field or an XML cell, and BuildStringOfRow joins a row's fields. The whole text is
 * built in memory and written once, wrapped in the workbook header and footer for XML.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Media.Animation;
using System.Windows.Shapes;
using System.Windows.Controls.Primitives;
using BELRELIO.PowerForms.Core;
using System.Reflection;

namespace BELRELIO.PowerForms.Controls
{
    public class DataGridExport
    {
        DataGrid Grid;
        List<string> _Headers;
        /// <summary>
        /// Optional header overrides, indexed by column DisplayIndex. The list is created on first
        /// access, so callers can fill it before calling Export.
        /// </summary>
        public List<string> Headers
        {
            get
            {
                if (_Headers == null)
                {
                    _Headers = new List<string>();
                }
                return _Headers;
            }
        }
        /// <summary>
        /// Culture used to parse cell text as numbers for XML output; the constructor replaces this
        /// default with the caller's culture.
        /// </summary>
        System.Globalization.CultureInfo CI = new System.Globalization.CultureInfo("en-US");
        /// <summary>
        /// Fixed culture for writing XML number cells, so the decimal separator is a period
        /// whatever culture was used for parsing.
        /// </summary>
        System.Globalization.CultureInfo CI_US = new System.Globalization.CultureInfo("en-US");
        public DataGridExport(DataGrid grid, System.Globalization.CultureInfo ci)
        {
            this.Grid = grid;
            this.CI = ci;
        }       

        public void Export()
        {
            var _dialog = new SaveFileDialog()
            {
                DefaultExt = "csv",
                Filter = "Excel XML (*.xml)|*.xml|CSV Files (*.csv)|*.csv|All files (*.*)|*.*",
                FilterIndex = 1
            };

            if (_dialog.ShowDialog() == true)
            {
                // Takes the text after the last dot and upper-cases it, so "report.csv" gives
                // "CSV". A name with no dot yields the whole name, and any extension other than
                // XML or CSV produces no rows or cells.
                string _ext = _dialog.SafeFileName.Substring(_dialog.SafeFileName.LastIndexOf('.') + 1).ToUpper(Localizer.CI_US);

                // Write this.Grid data to a file in the chosen format
                StringBuilder _dataToWrite = new StringBuilder();
                // With no ItemsSource the method returns before opening the file, so nothing is
                // written.
                if (Grid.ItemsSource == null) return;                
                
                List<string> _lstFields = new List<string>();
                // The header row is emitted only when column headers are shown.
                if (Grid.HeadersVisibility == DataGridHeadersVisibility.Column || Grid.HeadersVisibility == DataGridHeadersVisibility.All)
                {
                    foreach (DataGridColumn _c in Grid.Columns)
                    {
                        if (_c.Visibility == Visibility.Visible)
                        {
                            string header = "";
                            if (_c.Header != null)
                            {
                                header = _c.Header.ToString();
                            }
                            // A Headers entry at the column's DisplayIndex overrides the column's
                            // own header. With three entries, DisplayIndex 2 uses Headers[2] while
                            // DisplayIndex 3 keeps its own header.
                            if (Headers.Count > _c.DisplayIndex)
                            {
                                header = Headers[_c.DisplayIndex];
                            }
                            _lstFields.Add(FormatField(header, _ext));
                        }
                    }
                    BuildStringOfRow(_dataToWrite, _lstFields, _ext);
                }

                foreach (var row in Grid.ItemsSource)
                {
                    // The same list is reused for every row, so it is cleared first; the previous
                    // row's fields were already joined into the builder.
                    _lstFields.Clear();
                    foreach (DataGridColumn _c in Grid.Columns)
                    {
                        if (_c.Visibility == Visibility.Visible)
                        {
                            string _txt = "";
                            Binding _binding = null;
                            // A bound column gives its binding directly; for a template column the
                            // binding is recovered from its cell template below.
                            if (_c is DataGridBoundColumn)
                            {
                                _binding = (_c as DataGridBoundColumn).Binding as Binding;
                            }

                            // Template
                            if (_c is DataGridTemplateColumn)
                            {
                                // Materialises the cell template only to read the binding set on
                                // its Text property. No data context is set, so only the binding
                                // definition is used.
                                var _tmp = (_c as DataGridTemplateColumn).CellTemplate.LoadContent();
                                var _element = (FrameworkElement)_tmp;
                                if (_element is Grid)
                                {
                                    // Inside a Grid the order of preference is the first visible
                                    // TextBlock, then the first visible TextBox, then the first
                                    // child of any kind.
                                    var _uiElement = (_element as Grid).Children.FirstOrDefault(a => a is TextBlock && a.Visibility == Visibility.Visible);
                                    if (_uiElement == null)
                                    {
                                        _uiElement = (_element as Grid).Children.FirstOrDefault(a => a is TextBox && a.Visibility == Visibility.Visible);
                                    }
                                    if (_uiElement == null && (_element as Grid).Children.Count > 0)
                                    {
                                        _uiElement = (_element as Grid).Children[0];
                                    }
                                    if (_uiElement != null)
                                    {
                                        // Looks up a public static field named TextProperty by
                                        // reflection, so any element type that exposes one works.
                                        // The ParentBinding of its binding expression gives the
                                        // Binding.
                                        var _field = _uiElement.GetType().GetField("TextProperty");
                                        if (_field != null && _field.GetValue(null) != null && (_uiElement as FrameworkElement).GetBindingExpression((DependencyProperty)_field.GetValue(null)) != null)
                                        {
                                            _binding = (_uiElement as FrameworkElement).GetBindingExpression((DependencyProperty)_field.GetValue(null)).ParentBinding;
                                        }
                                    }
                                }
                                else
                                {
                                    var _field = _element.GetType().GetField("TextProperty");
                                    if (_field != null && _field.GetValue(null) != null && _element.GetBindingExpression((DependencyProperty)_field.GetValue(null)) != null)
                                    {
                                        _binding = _element.GetBindingExpression((DependencyProperty)_field.GetValue(null)).ParentBinding;
                                    }
                                }
                            }
                            // End Template

                            if (_binding != null)
                            {
                                // The path is used as a single property name on the row item. A
                                // path such as "Customer.Name" finds no property and leaves the
                                // text empty, and an empty path skips the lookup.
                                if (_binding.Path.Path != "")
                                {
                                    PropertyInfo _prop = row.GetType().GetProperty(_binding.Path.Path);
                                    if (_prop != null)
                                    {
                                        var _v = _prop.GetValue(row, null);
                                        if (_v != null)
                                        {
                                            _txt = _v.ToString();
                                        }
                                    }
                                }
                                // A non-empty text reaches the converter as the string from
                                // ToString, not as the original value; with empty text the whole
                                // row item is passed instead. A null converter result becomes an
                                // empty string.
                                if (_binding.Converter != null)
                                {
                                    if (_txt != "")
                                    {
                                        _txt = (_binding.Converter.Convert(_txt, typeof(string), _binding.ConverterParameter, _binding.ConverterCulture) ?? "").ToString();
                                    }
                                    else
                                    {
                                        _txt = (_binding.Converter.Convert(row, typeof(string), _binding.ConverterParameter, _binding.ConverterCulture) ?? "").ToString();
                                    }
                                }
                            }
                            
                            _lstFields.Add(FormatField(_txt, _ext));
                        }
                    }
                    BuildStringOfRow(_dataToWrite, _lstFields, _ext);
                }
 
                // The dialog's stream is opened only after every row has been built in memory.
                var _sw = new System.IO.StreamWriter(_dialog.OpenFile());

                // XML output wraps the rows in a SpreadsheetML workbook with one worksheet and a
                // single table; CSV gets no wrapper.
                if (_ext == "XML")
                {
                    _sw.WriteLine("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
                    _sw.WriteLine("<?mso-application progid=\"Excel.Sheet\"?>");
                    _sw.WriteLine("<Workbook xmlns=\"urn:schemas-microsoft-com:office:spreadsheet\">");
                    _sw.WriteLine("<DocumentProperties xmlns=\"urn:schemas-microsoft-com:office:office\">");
                    _sw.WriteLine("<Author></Author>");
                    // Created and LastSaved both take the current local date in the long date
                    // format of the current culture.
                    _sw.WriteLine("<Created>" + DateTime.Now.ToLocalTime().ToLongDateString() + "</Created>");
                    _sw.WriteLine("<LastSaved>" + DateTime.Now.ToLocalTime().ToLongDateString() + "</LastSaved>");
                    _sw.WriteLine("<Company></Company>");
                    _sw.WriteLine("<Version>12.00</Version>");
                    _sw.WriteLine("</DocumentProperties>");
                    _sw.WriteLine("<Worksheet ss:Name=\"Silverlight Export\" xmlns:ss=\"urn:schemas-microsoft-com:office:spreadsheet\">");
                    _sw.WriteLine("<Table>");
                }
                _sw.Write(_dataToWrite.ToString());
                if (_ext == "XML")
                {
                    _sw.WriteLine("</Table>");
                    _sw.WriteLine("</Worksheet>");
                    _sw.WriteLine("</Workbook>");
                }
                // Closing flushes the writer and releases the dialog's stream.
                _sw.Close();
            }
        }

        /// <summary>
        /// An XML row puts each cell on its own line between Row tags, and a CSV row joins its
        /// fields with commas on one line; any other format adds nothing.
        /// </summary>
        private void BuildStringOfRow(StringBuilder strBuilder, List<string> lstFields, string strFormat)
        {
            switch (strFormat)
            {
                case "XML":
                    strBuilder.AppendLine("<Row>");
                    strBuilder.AppendLine(String.Join("\r\n", lstFields.ToArray()));
                    strBuilder.AppendLine("</Row>");
                    break;
                case "CSV":
                    strBuilder.AppendLine(String.Join(",", lstFields.ToArray()));
                    break;
                default:
                    break;
            }
        }

        private string FormatField(string data, string format)
        {
            double value;
            switch (format)
            {
                case "XML":
                    value = 0;
                    // Text that parses as a number under CI with NumberStyles.Any becomes a Number
                    // cell rewritten in en-US form; with a German culture, "1.234,5" becomes
                    // 1234.5. Other text becomes a String cell, where & is replaced first so the
                    // ampersands added by &lt; and &gt; are not escaped a second time.
                    if (double.TryParse(data, System.Globalization.NumberStyles.Any, CI, out value))
                        return String.Format("<Cell><Data ss:Type=\"Number\">{0}</Data></Cell>", value.ToString(CI_US));
                    else
                        return String.Format("<Cell><Data ss:Type=\"String\">{0}</Data></Cell>", data == null ? data : data.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;"));
                case "CSV":
                    // Wraps the field in quotes, doubles any embedded quotes and drops line
                    // breaks, so He said "hi" becomes "He said ""hi""" and each record stays on
                    // one line.
                    return String.Format("\"{0}\"", data.Replace("\"", "\"\"").Replace("\n", "").Replace("\r", ""));
                default:
                    return data;
            }
        }
    }
}
