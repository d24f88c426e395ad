using System.Collections.Generic;

namespace BELRELIO.PowerForms.Core
{
    /// <summary>
    /// A list item on the client: its field values as name/value pairs (the client form of the
    /// server's ListItem).
    /// </summary>
    public class GenericListItem
    {
        private List<FieldValue> _Values;
        /// <summary>
        /// Created on first read, so Values is never null.
        /// </summary>
        public List<FieldValue> Values
        {
            get
            {
                if (_Values == null)
                {
                    _Values = new List<FieldValue>();
                }
                return _Values;
            }
            set { _Values = value; }
        }

        /// <summary>
        /// Names are matched without regard to case under the en-US culture. A missing or empty
        /// name returns an empty string, never null.
        /// </summary>
        public string GetValue(string name)
        {
            FieldValue fv = Find(name);
            return fv == null ? "" : fv.Value;
        }

        /// <summary>
        /// Overwrites the first case-insensitive match, otherwise appends.
        /// </summary>
        public void SetValue(string name, string value)
        {
            if (string.IsNullOrEmpty(name))
                return;
            FieldValue fv = Find(name);
            if (fv != null)
            {
                fv.Value = value;
                return;
            }
            Values.Add(new FieldValue(name, value));
        }

        private FieldValue Find(string name)
        {
            if (string.IsNullOrEmpty(name))
                return null;
            foreach (FieldValue fv in Values)
            {
                if (fv.Name != null && fv.Name.ToLower(Localizer.CI_US) == name.ToLower(Localizer.CI_US))
                {
                    return fv;
                }
            }
            return null;
        }
    }
}
