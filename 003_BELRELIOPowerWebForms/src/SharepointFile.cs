/*
 * Holds a list item ID, a file name and the file's raw bytes.
 */
namespace BELRELIO.PowerWebForms
{
    public class SharepointFile
    {
        public int ListItemID { get; set; }

        public string FileName { get; set; }

        public byte[] Contents { get; set; }
    }
}
