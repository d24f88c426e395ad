/*
 * Turns JSON grid columns and rows into a SpreadsheetML (XML Spreadsheet) workbook string.
 * DeserializeGridColumns and DeserializeGridData parse the two JSON payloads, and GetExcelXML
 * takes both results. It writes one bold header row from the column titles, then one row per data
 * dictionary, looking up each cell by the column's field key. Cell order in every row follows the
 * columns array, not the key order inside each dictionary.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web;

using System.Web.Script.Serialization;

using System.Security.Cryptography.X509Certificates;
using System.Security;
using Microsoft.SharePoint;

namespace BELRELIO.PowerWebForms
{
    public class ExportHelper
    {
        public class GridColumn
        {
            public string field { get; set; }
            public string title { get; set; }
        }

        public static GridColumn[] DeserializeGridColumns(string JSONGridColumns)
        {
            JavaScriptSerializer jsSerializer = new JavaScriptSerializer();
            // Raising MaxJsonLength lifts the serializer's default length cap, so large grids are
            // not rejected while parsing.
            jsSerializer.MaxJsonLength = int.MaxValue;
            return jsSerializer.Deserialize<GridColumn[]>(JSONGridColumns);
        }

        public static Dictionary<string, string>[] DeserializeGridData(string JSONData)
        {
            JavaScriptSerializer jsSerializer = new JavaScriptSerializer();
            jsSerializer.MaxJsonLength = int.MaxValue;
            return jsSerializer.Deserialize<Dictionary<string, string>[]>(JSONData);
        }

        /// <summary>
        /// SheetName defaults to empty. When ConvertNumbersToFixedDecimalPoint is set,
        /// numeric-looking values are rewritten in the Utils.CI_US number format.
        /// </summary>
        public static string GetExcelXML(GridColumn[] columns, Dictionary<string, string>[] data, string SheetName = "", bool ConvertNumbersToFixedDecimalPoint = false)
        {
            try
            {
                System.Text.StringBuilder sb = new System.Text.StringBuilder();
                sb.AppendLine("<?xml version=\"1.0\"?>");
                sb.AppendLine("<?mso-application progid=\"Excel.Sheet\"?>");
                sb.AppendLine(@"<Workbook xmlns=""urn:schemas-microsoft-com:office:spreadsheet"" xmlns:o=""urn:schemas-microsoft-com:office:office"" xmlns:x=""urn:schemas-microsoft-com:office:excel"" xmlns:ss = ""urn:schemas-microsoft-com:office:spreadsheet"" xmlns:html=""http://www.w3.org/TR/REC-html40"">");

                sb.AppendLine("<Styles>");
                // Style s62 is a bold font and is used only by the header cells.
                sb.AppendLine("<Style ss:ID=\"s62\">");
                sb.AppendLine("<Font ss:Bold=\"1\"/>");
                sb.AppendLine("</Style>");
                sb.AppendLine("</Styles>");

                // The sheet name is HTML-encoded because it sits inside a quoted attribute, where
                // a raw quote or angle bracket would break the XML.
                sb.AppendLine("<Worksheet ss:Name=\"" + HttpUtility.HtmlEncode(SheetName) + "\">");

                sb.AppendLine("<Table>");

                // header
                sb.AppendLine("<Row>");
                // Each column title becomes a header cell in s62, encoded like the sheet name.
                for (int i = 0; i <= columns.Length - 1; i++)
                {
                    sb.Append("<Cell ss:StyleID=\"s62\">");
                    sb.Append("<Data ss:Type=\"String\">");
                    sb.Append(HttpUtility.HtmlEncode(columns[i].title));
                    sb.Append("</Data></Cell>");
                }
                sb.AppendLine("</Row>");

                // rows
                for (int j = 0; j <= data.Length - 1; j++)
                {
                    sb.AppendLine("<Row>");
                    Dictionary<string, string> dataLine = data[j];
                    foreach (GridColumn column in columns)
                    {
                        // A field missing from the row writes an empty Cell.
                        if (dataLine.ContainsKey(column.field))
                        {
                            sb.Append("<Cell>");
                            // Every cell is typed String, including values that went through
                            // number conversion.
                            sb.Append("<Data ss:Type=\"String\">");

                            // A null value becomes empty text before it is passed to
                            // Utils.ClearXml.
                            string sVal = Utils.ClearXml(dataLine[column.field] ?? "").ToString();
                            if (ConvertNumbersToFixedDecimalPoint)
                            {
                                double dVal = 0;
                                if (double.TryParse(sVal, System.Globalization.NumberStyles.Any, Utils.CI_US, out dVal))
                                {
                                    // Example, if Utils.CI_US uses ',' for grouping and '.' for
                                    // decimals: "1,234.50" parses under NumberStyles.Any to 1234.5
                                    // and is written back as "1234.5". Text that does not parse is
                                    // left as it was.
                                    sVal = dVal.ToString(Utils.CI_US);
                                }
                            }
                            sb.Append(sVal);
                            sb.Append("</Data>");
                            sb.Append("</Cell>");
                        }
                        else
                        {
                            // A self-closing Cell keeps the later cells in their columns when a
                            // row has no value for this field.
                            sb.Append("<Cell/>");
                        }
                    }
                    sb.AppendLine("</Row>");
                }
                sb.AppendLine("</Table>");
                sb.AppendLine("</Worksheet>");

                sb.AppendLine("</Workbook>");

                return sb.ToString();
            }
            catch (Exception e)
            {
                throw e;
            }
        }
    }
}
