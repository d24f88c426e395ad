namespace BELRELIO.PowerForms
{
    using System;

    /// <summary>
    /// Result of saving a form design: the customization's Id, or Error on failure.
    /// </summary>
    public class CustomizationSavedEventArgs : EventArgs
    {
        public Exception Error { get; set; }
        public string Id { get; set; }
    }
}
