namespace BELRELIO.PowerForms
{
    using System;

    /// <summary>
    /// Result of loading or parsing a form design: Template, or Error on failure.
    /// </summary>
    public class CustomizationLoadedEventArgs : EventArgs
    {
        public Exception Error { get; set; }
        public FormTemplate Template { get; set; }
    }
}
