using System.Collections.Generic;
using System.Globalization;

namespace BELRELIO.PowerForms.Core
{
    /// <summary>
    /// Translations of the designer's texts by key. A form template carries its own Localizer,
    /// filled from the template's translations; ApplyToGlobalLocalizer makes them the texts of the
    /// whole plug-in (Instance).
    /// </summary>
    public class Localizer
    {
        /// <summary>
        /// The fixed culture for parsing and formatting stored values, independent of the user's
        /// locale.
        /// </summary>
        public static CultureInfo CI_US = new CultureInfo("en-US");

        private static Localizer _Instance;
        public static Localizer Instance
        {
            get
            {
                if (_Instance == null)
                {
                    _Instance = new Localizer();
                }
                return _Instance;
            }
        }

        private Dictionary<string, string> Translations = new Dictionary<string, string>();

        /// <summary>
        /// A key without a translation is returned as it is, so an untranslated text still shows
        /// something meaningful.
        /// </summary>
        public string GetTranslation(string key)
        {
            string text;
            if (key != null && Translations.TryGetValue(key, out text))
            {
                return text;
            }
            return key;
        }

        /// <summary>
        /// Adds the translation or replaces the one already held for the key.
        /// </summary>
        public void SetTranslation(string key, string text)
        {
            if (string.IsNullOrEmpty(key)) return;
            Translations[key] = text;
        }

        /// <summary>
        /// Copies every translation of this localizer into the global one; keys that only the
        /// global localizer holds keep their texts.
        /// </summary>
        public void ApplyToGlobalLocalizer()
        {
            if (this == Instance) return;
            foreach (KeyValuePair<string, string> t in Translations)
            {
                Instance.SetTranslation(t.Key, t.Value);
            }
        }
    }
}
