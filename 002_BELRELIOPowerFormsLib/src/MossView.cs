/*
 * Plain data holder pairing a view's ID and name with its list ID.
 */
namespace BELRELIO.PowerForms.Lib
{
    public class MossView
    {
        public string ViewId { get; set; }

        public string ViewName { get; set; }

        public string ListId { get; set; }
    }
}
