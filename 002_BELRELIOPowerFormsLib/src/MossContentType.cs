/*
 * Holds a content type's name, ID and scope, plus a collection of its properties.
 */
namespace BELRELIO.PowerForms.Lib {
    using BELRELIO.PowerForms.Core;
    
    public class MossContentType {
        private ListPropertyCollection _Properties;
        
        public string Name {get;set;}
        
        public string ID {get;set;}
        
        public string Scope {get;set;}
        
        /// <summary>
        /// Created on first read, so Properties never returns null and callers can add to it
        /// directly.
        /// </summary>
        public ListPropertyCollection Properties {
            get {
                if ((_Properties == null)) {
                    _Properties = new ListPropertyCollection();
                }
                return _Properties;
            }
        }
    }
}
