namespace BELRELIO.PowerForms
{
    /// <summary>
    /// An entry of a link menu: the text shown and the page opened, with its window options.
    /// </summary>
    public class LinkMenuItem
    {
        public string Text { get; set; }
        public string Url { get; set; }
        public string WindowOptions { get; set; }
    }
}
