namespace BELRELIO.PowerForms.Lib
{
    /// <summary>
    /// A file attached to a list item: already on the server (Uploaded) or picked for upload.
    /// </summary>
    public class Attachment
    {
        public string FileName { get; set; }
        public string Path { get; set; }
        public bool Uploaded { get; set; }
        public object Tag { get; set; }
    }
}
