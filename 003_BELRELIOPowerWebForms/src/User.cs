/*
 * Describes a user serialized to XML with login, id, full name, admin flag and email as
 * attributes, plus a group list.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms
{
    public class User
    {
        private List<Group> _Groups = null;

        [XmlAttribute]
        public string LoginName { get; set; }

        [XmlAttribute]
        public string ID { get; set; }

        [XmlAttribute]
        public string FullName { get; set; }

        [XmlAttribute]
        public bool IsSiteAdmin { get; set; }

        [XmlAttribute]
        public string Email { get; set; }

        /// <summary>
        /// Reading Groups never gives null: an unset list is created empty on first read, and
        /// assigning null makes the next read create a fresh one.
        /// </summary>
        public List<Group> Groups
        {
            get
            {
                if (_Groups == null)
                {
                    _Groups = new List<Group>();
                }
                return _Groups;
            }
            set
            {
                _Groups = value;
            }
        }
    }
}
