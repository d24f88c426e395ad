/*
 * Carries descriptive data for one list as settable properties, with no behavior or validation.
 */
namespace BELRELIO.PowerForms.Lib
{
    public class MossList
    {
        /// <summary>
        /// Every string property stays null until assigned.
        /// </summary>
        public string ListId { get; set; }
        public string ListTitle { get; set; }
        public string ListName { get; set; }
        public string BaseType { get; set; }
        public bool EnableAttachments { get; set; }
        public string Url { get; set; }
    }
}
