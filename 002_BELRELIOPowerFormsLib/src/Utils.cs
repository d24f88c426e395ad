using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Browser;
using System.Windows.Controls;
using System.Windows.Media;
using BELRELIO.PowerForms.Core;

namespace BELRELIO.PowerForms.Lib
{
    /// <summary>
    /// Helpers shared by the designer's parts: combo values, colours, lookup values, number
    /// conversions, search spec conversions, the host page and the service bindings.
    /// </summary>
    public static class Utils
    {
        #region Combo boxes

        /// <summary>
        /// The value of the selected item: the item itself when it is text, the Content of a
        /// ComboBoxItem, otherwise the item's Id (ComboItem and the like). No selection gives "".
        /// </summary>
        public static string GetComboValue(ComboBox cmb)
        {
            return GetComboValue(cmb.SelectedItem);
        }

        public static string GetComboValue(object item)
        {
            if (item == null) return "";
            if (item is string) return (string)item;
            if (item is ComboBoxItem) return "" + ((ComboBoxItem)item).Content;

            PropertyInfo id = item.GetType().GetProperty("Id");
            if (id != null) return "" + id.GetValue(item, null);

            return item.ToString();
        }

        /// <summary>
        /// Selects the first item whose value (see GetComboValue) is the given value; a value
        /// that no item has leaves the selection as it is.
        /// </summary>
        public static void SetComboValue(ComboBox cmb, string value, bool ignoreCase)
        {
            SetComboValue(cmb, value, ignoreCase, false);
        }

        /// <summary>
        /// As above; with unselectIfNotFound a value that no item has clears the selection.
        /// </summary>
        public static void SetComboValue(ComboBox cmb, string value, bool ignoreCase, bool unselectIfNotFound)
        {
            StringComparison comparison = ignoreCase ? StringComparison.OrdinalIgnoreCase : StringComparison.Ordinal;
            foreach (object item in cmb.Items)
            {
                if (string.Equals(GetComboValue(item), value ?? "", comparison))
                {
                    cmb.SelectedItem = item;
                    return;
                }
            }
            if (unselectIfNotFound)
            {
                cmb.SelectedIndex = -1;
            }
        }

        #endregion

        #region Colours

        /// <summary>
        /// Reads "#AARRGGBB" or "#RRGGBB" (the "#" may be left out); anything else gives the
        /// default colour.
        /// </summary>
        public static Color GetColor(string color, Color defaultColor)
        {
            if (string.IsNullOrEmpty(color)) return defaultColor;

            string hex = color.Trim().TrimStart('#');
            uint argb;
            if (hex.Length == 6) hex = "FF" + hex;
            if (hex.Length != 8 || !uint.TryParse(hex, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out argb))
            {
                return defaultColor;
            }

            return Color.FromArgb((byte)(argb >> 24), (byte)(argb >> 16), (byte)(argb >> 8), (byte)argb);
        }

        /// <summary>
        /// The colour as "#AARRGGBB", the form GetColor reads.
        /// </summary>
        public static string GetColorString(Color color)
        {
            return string.Format(CultureInfo.InvariantCulture, "#{0:X2}{1:X2}{2:X2}{3:X2}", color.A, color.R, color.G, color.B);
        }

        #endregion

        #region Numbers and calendars

        /// <summary>
        /// Reads an integer written in the en-US form; empty or unreadable text gives the default.
        /// </summary>
        public static int ConvertUSInt(string value, int defaultValue)
        {
            int result;
            if (int.TryParse(value, NumberStyles.Integer | NumberStyles.AllowThousands, Localizer.CI_US, out result))
            {
                return result;
            }
            return defaultValue;
        }

        /// <summary>
        /// Reads a number written in the en-US form; empty or unreadable text gives null.
        /// </summary>
        public static double? ConvertUSDoubleNullable(string value)
        {
            double result;
            if (double.TryParse(value, NumberStyles.Float | NumberStyles.AllowThousands, Localizer.CI_US, out result))
            {
                return result;
            }
            return null;
        }

        /// <summary>
        /// The calendar's name as the server writes it, e.g. "GregorianCalendar (Localized)".
        /// </summary>
        public static string GetCalendarName(System.Globalization.Calendar cal)
        {
            string calName = cal.ToString().Replace("System.Globalization.", "");
            if (cal is GregorianCalendar)
                calName += " (" + ((GregorianCalendar)cal).CalendarType.ToString() + ")";
            return calName;
        }

        #endregion

        #region Lookup values

        /// <summary>
        /// The id of a lookup value "id;#name"; a value without ';' is returned whole.
        /// </summary>
        public static string GetIdFromLookupValue(string value)
        {
            if (!string.IsNullOrEmpty(value) && value.IndexOf(';') >= 0)
            {
                return value.Substring(0, value.IndexOf(';'));
            }
            return value;
        }

        /// <summary>
        /// The name of a lookup value "id;#name"; a value without ";#" is returned whole.
        /// </summary>
        public static string GetNameFromLookupValue(string value)
        {
            if (string.IsNullOrEmpty(value)) return "";
            int i = value.IndexOf(";#");
            return i < 0 ? value : value.Substring(i + 2);
        }

        /// <summary>
        /// The ids of a multi lookup value "1;#A;#2;#B" joined by the separator: "1" + separator + "2".
        /// </summary>
        public static string GetLookupValues(string value, string separator)
        {
            return JoinLookupParts(value, separator, 0);
        }

        /// <summary>
        /// The names of a multi lookup value "1;#A;#2;#B" joined by the separator: "A" + separator + "B".
        /// </summary>
        public static string GetLookupNames(string value, string separator)
        {
            return JoinLookupParts(value, separator, 1);
        }

        private static string JoinLookupParts(string value, string separator, int first)
        {
            if (string.IsNullOrEmpty(value)) return "";
            string[] split = Regex.Split(value, ";#");
            List<string> parts = new List<string>();
            for (int i = first; i < split.Length; i += 2)
            {
                parts.Add(split[i]);
            }
            return string.Join(separator ?? "", parts.ToArray());
        }

        #endregion

        #region Search specs

        public static SearchSpec GetLocalSearchSpecFromServerSearchSpec(WSData.SearchSpec ss)
        {
            return new SearchSpec
            {
                FieldName = ss.FieldName,
                FieldValue = ss.FieldValue,
                Operator = ss.Operator,
                Type = ss.Type,
                Clause = ss.Clause,
                IgnoreBlank = ss.IgnoreBlank,
                LeftParenthesis = ss.LeftParenthesis,
                RightParenthesis = ss.RightParenthesis,
                MaxCountForInOperator = ss.MaxCountForInOperator
            };
        }

        public static WSData.SearchSpec GetServerSearchSpecFromSearchSpec(SearchSpec ss)
        {
            return new WSData.SearchSpec
            {
                FieldName = ss.FieldName,
                FieldValue = ss.FieldValue,
                Operator = ss.Operator,
                Type = ss.Type,
                Clause = ss.Clause,
                IgnoreBlank = ss.IgnoreBlank,
                LeftParenthesis = ss.LeftParenthesis,
                RightParenthesis = ss.RightParenthesis,
                MaxCountForInOperator = ss.MaxCountForInOperator
            };
        }

        #endregion

        #region Host page

        /// <summary>
        /// The value of a parameter of the host page's address; "" when it has none.
        /// </summary>
        public static string RequestValue(string key)
        {
            string value;
            if (HtmlPage.Document.QueryString.TryGetValue(key, out value))
            {
                return value;
            }
            return "";
        }

        public static void OpenHtmlWindow(string url, string windowName, string options)
        {
            HtmlPage.Window.Navigate(new Uri(url, UriKind.RelativeOrAbsolute), windowName, options);
        }

        /// <summary>
        /// Shows the HTML text in a window of its own: it is written to a page whose relative links
        /// resolve against the server's address.
        /// </summary>
        public static void OpenHtmlWindowWithContent(string content, string windowName, string options, string serverUrl)
        {
            string file = Path.Combine(Path.GetTempPath(), windowName + "_" + Guid.NewGuid().ToString("N") + ".htm");
            File.WriteAllText(file, "<html><head><base href=\"" + ClearXml(serverUrl) + "/\" /></head><body>" + content + "</body></html>", Encoding.UTF8);
            OpenHtmlWindow(new Uri(file).AbsoluteUri, windowName, options);
        }

        #endregion

        #region Services

        /// <summary>
        /// Fits the binding's security to the address: transport security for https, none for http.
        /// </summary>
        public static void FixServiceProtocol(Binding binding, string url)
        {
            BasicHttpBinding basic = binding as BasicHttpBinding;
            if (basic == null) return;

            basic.Security.Mode = url.StartsWith("https:", StringComparison.OrdinalIgnoreCase) ? BasicHttpSecurityMode.Transport : BasicHttpSecurityMode.None;
        }

        /// <summary>
        /// The binding of the server's web services (SOAP 1.1 over HTTP), taking messages of any
        /// size, as the client configuration of the plug-in gave it.
        /// </summary>
        public static BasicHttpBinding CreateServiceBinding(string url)
        {
            BasicHttpBinding binding = new BasicHttpBinding { MaxReceivedMessageSize = int.MaxValue, MaxBufferSize = int.MaxValue };
            FixServiceProtocol(binding, url);
            return binding;
        }

        /// <summary>
        /// The text encrypted with Triple DES (ECB, PKCS7) under the UTF-8 bytes of the key, as
        /// Base64; the server's Encryption uses the same scheme.
        /// </summary>
        public static string Encrypt(string text, string key)
        {
            byte[] raw = Encoding.UTF8.GetBytes(text);
            using (TripleDESCryptoServiceProvider tripleDes = new TripleDESCryptoServiceProvider { Key = Encoding.UTF8.GetBytes(key), Mode = CipherMode.ECB, Padding = PaddingMode.PKCS7 })
            using (ICryptoTransform encryptor = tripleDes.CreateEncryptor())
            {
                byte[] output = encryptor.TransformFinalBlock(raw, 0, raw.Length);
                return Convert.ToBase64String(output);
            }
        }

        #endregion

        #region Strings

        internal static string ClearXml(string s)
        {
            if (string.IsNullOrEmpty(s))
                return "";

            return s.Replace("&", "&amp;").Replace("\"", "&quot;").Replace("<", "&lt;").Replace(">", "&gt;");
        }

        internal static string BuildStringFromList(IEnumerable<string> list)
        {
            return string.Join(";", list);
        }

        internal static List<string> BuildStringList(string str)
        {
            List<string> s = new List<string>();
            if (!string.IsNullOrEmpty(str))
            {
                foreach (string a in str.Split(';'))
                {
                    if (a.Trim() != "")
                    {
                        s.Add(a.Trim());
                    }
                }
            }
            return s;
        }

        #endregion
    }
}
