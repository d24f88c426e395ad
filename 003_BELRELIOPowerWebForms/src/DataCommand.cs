/*
 * Carries one data request: an action, a list given by URL and by id or name, a folder, an object
 * type and an item.
 */
using System;

namespace BELRELIO.PowerWebForms
{
    public class DataCommand
    {
        public ListItem DataItem { get; set; }
        public string Action { get; set; }
        public string ListUrl { get; set; }
        public string ListIdOrName { get; set; }
        public string FolderName { get; set; }
        public string FSObjectType { get; set; }
    }
}
