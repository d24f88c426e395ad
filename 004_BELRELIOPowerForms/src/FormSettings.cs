/*
 * Holds a shared static list of expression templates as plain strings. Words in square brackets
 * mark slots to be replaced with real arguments.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;

namespace BELRELIO.PowerForms
{
    public class FormSettings
    {
        /// <summary>
        /// Each entry is one call or token pattern, such as "round([number], [decimals])" or
        /// "{p:[parameter]}". Some take a quoted field name and others take unquoted values. Two
        /// entries named mid differ only in the optional [length] argument. The array is public,
        /// static and writable, so a change made through it is seen everywhere it is read.
        /// </summary>
        public static string[] Functions = { 
                                                "FieldValue(\"[field]\")",
                                                "FieldDisplayValue(\"[field]\")",
                                                "FieldValue_Value(\"[field]\")",
                                                "FieldValue_Name(\"[field]\")",
                                                "FieldValues(\"[field]\", \"[seperator]\")",
                                                "FieldNames(\"[field]\", \"[seperator]\")",
                                                "PropertyValue(\"[property]\")",
                                                "{[field]}", "{value:[field]}", "{name:[field]}", "{p:[parameter]}",
                                                "now()", "today()", "day([date])", "date([year], [month], [day])", "month([date])", "year([date])",
                                                "adddays([date], [days])", "addmonths([date], [months])", "addyears([date], [years])",
                                                "rnd()",
                                                "mid([string], [index])", "mid([string], [index], [length])", "len([string])", "trim([string])", "ifn([condition], [true], [false])",
                                                "ifd([condition], [true], [false])", "ifs([condition], [true], [false])", "format([value], [format])", 
                                                "ucase([string])", "lcase([string])", "wcase([string])", "replace([original], [replaced], [newvalue])",
                                                "int([value])", "round([number], [decimals])", 
                                                "nn([value])", "nnf([value], [format])", "nnus([value])", "part([string], [delim], [index])"
                                };
    }
}
