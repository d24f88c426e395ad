/*
 * Two data holders: CustomizationResult carries a form template, its JSON, trial and expiry data,
 * an error and a list. AllCustomizationsResult pairs an error message with an array of
 * customizations.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace BELRELIO.PowerWebForms
{
    public class CustomizationResult
    {
        public Exception Error { get; set; }

        public FormTemplate Template { get; set; }

        public bool IsTrial { get; set; }
        public DateTime Expires { get; set; }

        public string JSON { get; set; }

        public List MossList { get; set; }  // Allows specification of a MOSS List
    }

    public class AllCustomizationsResult
    {
        public string ErrorMessage { get; set; }
        public ListCustomization[] Customizations { get; set; }

    }
}
