namespace BELRELIO.PowerForms
{
    using System;
    using BELRELIO.PowerForms.Lib.WSData;

    /// <summary>
    /// Result of listing the customizations of a list: Customizations, or Error on failure.
    /// </summary>
    public class AllCustomizationsLoadedEventArgs : EventArgs
    {
        public Exception Error { get; set; }
        public ListCustomization[] Customizations { get; set; }
    }
}
