namespace BELRELIO.PowerForms
{
    using System;

    /// <summary>
    /// A text result of the server, or Error on failure.
    /// </summary>
    public class StringResultEventArgs : EventArgs
    {
        public Exception Error { get; set; }
        public string Result { get; set; }
    }
}
