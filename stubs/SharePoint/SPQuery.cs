// Stand-in for SharePoint's CAML queries (SPQuery): runs the query over the items of the farm file's list.
// Where with And/Or, Eq, Neq, Gt, Geq, Lt, Leq, Contains, BeginsWith, IsNull, IsNotNull, In, DateRangesOverlap;
// Value types Text, Note, Choice, Number, Currency, Integer, Counter, DateTime (IncludeTimeValue, Today, Now),
// Lookup (by text, or by id with LookupId='TRUE'), User (UserID), Boolean; OrderBy; RowLimit; Folder and Scope.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint
{
    public partial class SPQuery
    {
        public SPQuery() { Query = ""; }

        public SPQuery(SPView view)
        {
            Query = view.Query;
            RowLimit = view.RowLimit;
            ViewFields = string.Concat(view.ViewFields.Names.Select(n => "<FieldRef Name='" + n + "' />"));
        }

        public string Query { get; set; }

        public uint RowLimit { get; set; }

        /// <summary>Kept as given: the items the query returns carry all their fields.</summary>
        public string ViewFields { get; set; }

        public string ViewAttributes { get; set; }

        public SPFolder Folder { get; set; }

        /// <summary>The items of the list that the query selects, in its order, up to its row limit.</summary>
        internal List<SPListItem> Run(SPList list)
        {
            XElement query = XElement.Parse("<Query>" + (Query ?? "") + "</Query>");
            string scope = "";
            if (!string.IsNullOrEmpty(ViewAttributes))
            {
                XElement attributes = XElement.Parse("<View " + ViewAttributes + " />");
                scope = FarmStore.Attr(attributes, "Scope");
            }
            string folder = "";
            if (Folder != null)
                Folder.Locate(out folder);
            IEnumerable<SPListItem> items = list.ItemElements.Select(i => new SPListItem(i, list)).Where(i => InScope(i, folder, scope));
            XElement where = query.Element("Where");
            if (where != null && where.Elements().Any())
                items = items.Where(i => Matches(i, where.Elements().First()));
            List<SPListItem> selected = items.ToList();
            XElement orderBy = query.Element("OrderBy");
            if (orderBy != null && orderBy.Elements("FieldRef").Any())
                selected.Sort((a, b) => Compare(a, b, orderBy.Elements("FieldRef")));
            if (RowLimit > 0 && selected.Count > RowLimit)
                selected = selected.Take((int)RowLimit).ToList();
            return selected;
        }

        private static bool InScope(SPListItem item, string folder, string scope)
        {
            string dir = item.Dir;
            bool isFolder = item.FileSystemObjectType == SPFileSystemObjectType.Folder;
            switch (scope)
            {
                case "RecursiveAll": return SPAddress.Under("/" + dir, "/" + folder) && !(isFolder && ("/" + dir + "/" + item.Name).Trim('/') == folder);
                case "Recursive": return !isFolder && SPAddress.Under("/" + dir, "/" + folder);
                case "FilesOnly": return !isFolder && dir == folder;
                default: return dir == folder;
            }
        }

        private static int Compare(SPListItem a, SPListItem b, IEnumerable<XElement> fieldRefs)
        {
            foreach (XElement fieldRef in fieldRefs)
            {
                SPField field = a.Fields.Find(FarmStore.Attr(fieldRef, "Name"));
                if (field == null)
                    continue;
                bool lookupId = FarmStore.Attr(fieldRef, "LookupId").ToUpperInvariant() == "TRUE";
                string type = field.TypeAsString == "Calculated" ? FarmStore.Attr(field.Definition, "ResultType", "Text") : field.TypeAsString;
                int result = CompareValues(Operand(a.Raw(field.InternalName), type, lookupId), Operand(b.Raw(field.InternalName), type, lookupId), ValueKind(type, lookupId));
                if (FarmStore.Attr(fieldRef, "Ascending", "TRUE").ToUpperInvariant() == "FALSE")
                    result = -result;
                if (result != 0)
                    return result;
            }
            return a.ID.CompareTo(b.ID);
        }

        private static string ValueKind(string type, bool lookupId)
        {
            switch (type)
            {
                case "Number":
                case "Currency":
                case "Integer":
                case "Counter":
                case "ModStat":
                    return "Number";
                case "Lookup":
                case "LookupMulti":
                case "User":
                case "UserMulti":
                    return lookupId ? "Number" : "Text";
                case "DateTime":
                    return "DateTime";
                case "Boolean":
                case "Attachments":
                    return "Boolean";
                default:
                    return "Text";
            }
        }

        /// <summary>The values a stored field text stands for: one, or each of a multi-value lookup or choice.</summary>
        private static List<string> Values(string stored, string type, bool lookupId)
        {
            if (string.IsNullOrEmpty(stored))
                return new List<string>();
            if (type.StartsWith("Lookup") || type.StartsWith("User"))
            {
                if (!stored.Contains(";#"))
                    return new List<string> { stored };
                return new SPFieldLookupValueCollection(stored).Select(v => lookupId ? v.LookupId.ToString(CultureInfo.InvariantCulture) : v.LookupValue).ToList();
            }
            if (type == "MultiChoice")
                return stored.Split(new[] { ";#" }, StringSplitOptions.RemoveEmptyEntries).ToList();
            return new List<string> { stored };
        }

        private static string Operand(string stored, string type, bool lookupId)
        {
            return Values(stored, type, lookupId).FirstOrDefault();
        }

        private static int CompareValues(string left, string right, string kind)
        {
            if (left == null || right == null)
                return left == null ? (right == null ? 0 : -1) : 1;
            switch (kind)
            {
                case "Number":
                    if (SPFieldValues.TryNumber(left, out double l) && SPFieldValues.TryNumber(right, out double r))
                        return l.CompareTo(r);
                    break;
                case "DateTime":
                    if (SPFieldValues.TryDate(left, out DateTime ld) && SPFieldValues.TryDate(right, out DateTime rd))
                        return ld.CompareTo(rd);
                    break;
                case "Boolean":
                    return Flag(left).CompareTo(Flag(right));
            }
            return string.Compare(left, right, StringComparison.CurrentCultureIgnoreCase);
        }

        private static bool Flag(string text)
        {
            text = text.Trim().ToLowerInvariant();
            return text == "1" || text == "true" || text == "yes";
        }

        private static bool Matches(SPListItem item, XElement condition)
        {
            string name = condition.Name.LocalName;
            if (name == "And")
                return condition.Elements().All(c => Matches(item, c));
            if (name == "Or")
                return condition.Elements().Any(c => Matches(item, c));
            XElement fieldRef = condition.Element("FieldRef");
            if (fieldRef == null)
                throw new SPException("One or more field types are not installed properly. Go to the list settings page to delete these fields.");
            SPField field = item.Fields.Find(FarmStore.Attr(fieldRef, "Name"));
            if (field == null)
                throw new SPException("One or more field types are not installed properly. Go to the list settings page to delete these fields.");
            bool lookupId = FarmStore.Attr(fieldRef, "LookupId").ToUpperInvariant() == "TRUE";
            string type = field.TypeAsString == "Calculated" ? FarmStore.Attr(field.Definition, "ResultType", "Text") : field.TypeAsString;
            List<string> values = Values(item.Raw(field.InternalName), type, lookupId);
            if (name == "IsNull")
                return values.Count == 0;
            if (name == "IsNotNull")
                return values.Count > 0;
            if (name == "DateRangesOverlap")
                return DateRangesOverlap(item, condition);
            List<XElement> operands = name == "In" ? condition.Elements("Values").Elements("Value").ToList() : condition.Elements("Value").ToList();
            // A Membership condition, such as Membership Type='CurrentUserGroups' around a
            // FieldRef, has no Value element, so in this stub it ends here with this exception.
            // SharePoint supports Membership filters.
            if (operands.Count == 0)
                throw new SPException("Cannot complete this action. Please try again.");
            foreach (XElement operand in operands)
            {
                string valueType = FarmStore.Attr(operand, "Type", "Text");
                string kind = lookupId || valueType == "Integer" || valueType == "Counter" || valueType == "Number" || valueType == "Currency" || valueType == "ModStat" ? "Number"
                    : valueType == "DateTime" ? "DateTime" : valueType == "Boolean" ? "Boolean" : "Text";
                if ((type.StartsWith("Lookup") || type.StartsWith("User")) && !lookupId && kind == "Number" && valueType != "Lookup")
                    values = Values(item.Raw(field.InternalName), type, true);
                string wanted = OperandText(operand, kind);
                bool dateOnly = kind == "DateTime" && FarmStore.Attr(operand, "IncludeTimeValue").ToUpperInvariant() != "TRUE";
                if (Test(name, values, wanted, kind, dateOnly))
                    return true;
            }
            return false;
        }

        /// <summary>The text of a Value element, with its Today, Now and UserID elements put in.</summary>
        private static string OperandText(XElement operand, string kind)
        {
            XElement special = operand.Elements().FirstOrDefault();
            if (special == null)
                return operand.Value;
            switch (special.Name.LocalName)
            {
                case "Today":
                    return DateTime.Today.AddDays(int.Parse(FarmStore.Attr(special, "OffsetDays", FarmStore.Attr(special, "Offset", "0")))).ToString(SPFieldValues.DateFormat, CultureInfo.InvariantCulture);
                case "Now":
                    return DateTime.Now.ToString(SPFieldValues.DateFormat, CultureInfo.InvariantCulture);
                case "UserID":
                    SPContext context = SPContext.Current;
                    return context == null ? "" : context.Web.CurrentUser.ID.ToString(CultureInfo.InvariantCulture);
                default:
                    return operand.Value;
            }
        }

        private static bool Test(string operation, List<string> values, string wanted, string kind, bool dateOnly)
        {
            if (operation == "Neq")
                return !values.Any(v => Equal(v, wanted, kind, dateOnly));
            foreach (string value in values)
            {
                int order = kind == "DateTime" && dateOnly ? CompareDates(value, wanted) : CompareValues(value, wanted, kind);
                switch (operation)
                {
                    case "Eq":
                    case "In":
                        if (order == 0) return true;
                        break;
                    case "Gt": if (order > 0) return true; break;
                    case "Geq": if (order >= 0) return true; break;
                    case "Lt": if (order < 0) return true; break;
                    case "Leq": if (order <= 0) return true; break;
                    case "Contains":
                        if (value.IndexOf(wanted, StringComparison.CurrentCultureIgnoreCase) >= 0) return true;
                        break;
                    case "BeginsWith":
                        if (value.StartsWith(wanted, StringComparison.CurrentCultureIgnoreCase)) return true;
                        break;
                    default:
                        throw new SPException("Cannot complete this action. The query operator " + operation + " is not known.");
                }
            }
            return false;
        }

        private static bool Equal(string value, string wanted, string kind, bool dateOnly)
        {
            return (kind == "DateTime" && dateOnly ? CompareDates(value, wanted) : CompareValues(value, wanted, kind)) == 0;
        }

        private static int CompareDates(string left, string right)
        {
            if (SPFieldValues.TryDate(left, out DateTime l) && SPFieldValues.TryDate(right, out DateTime r))
                return l.Date.CompareTo(r.Date);
            return CompareValues(left, right, "Text");
        }

        /// <summary>Whether the range between the first two FieldRefs (start, end) holds the Value's date.</summary>
        private static bool DateRangesOverlap(SPListItem item, XElement condition)
        {
            // Week, Month and Year elements inside the Value are not expanded by OperandText,
            // which returns their empty text, so the value is only ever a single day. SharePoint
            // widens such a value to the whole week, month or year around the date.
            List<string> bounds = condition.Elements("FieldRef").Select(f => item.Raw(item.Fields.GetField(FarmStore.Attr(f, "Name")).InternalName)).ToList();
            XElement operand = condition.Element("Value");
            if (bounds.Count == 0 || operand == null || !SPFieldValues.TryDate(OperandText(operand, "DateTime"), out DateTime day))
                return false;
            if (!SPFieldValues.TryDate(bounds[0] ?? "", out DateTime start))
                return false;
            DateTime end = start;
            if (bounds.Count > 1 && !SPFieldValues.TryDate(bounds[1] ?? "", out end))
                end = start;
            return start.Date <= day.Date && day.Date <= end.Date;
        }
    }
}
