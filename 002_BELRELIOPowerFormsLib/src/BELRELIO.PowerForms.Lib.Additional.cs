/*
 * Defines argument objects for the library's asynchronous operations: loading list info, list
 * collections, generic items and column history, inserting and updating items, and returning
 * string arrays. Most pair a result with an Error property, so a handler can read either the
 * result or the exception from one object. Content-type info carries only the result, with no
 * Error property.
 */
using System;
using System.Collections.Generic;
using System.Linq.Expressions;
using System.Reflection;
using BELRELIO.PowerForms.Lib.WSData;

using FieldInfo = System.Reflection.FieldInfo;
using BELRELIO.PowerForms.Lib;
using BELRELIO.PowerForms.Lib.WSListInfo;
namespace BELRELIO.PowerForms.Lib
{
    public class ListInfoEventArgs : EventArgs
    {
        public System.Exception Error { get; set; }
        public WSListInfo.List List { get; set; }
    }

    public class ListCollectionLoadEventArgs : EventArgs
    {
        public System.Exception Error { get; set; }
        public WSListInfo.List[] Lists { get; set; }
    }

    public class ContentTypeInfoEventArgs : EventArgs
    {
        public MossContentType ContentType { get; set; }
    }

    public class GenericItemLoadEventArgs
    {
        public GenericItemLoadEventArgs()
        {

        }

        /// <summary>
        /// The list is stored as given rather than copied. Passing null is allowed, because the
        /// DataItems getter then replaces it with an empty list.
        /// </summary>
        public GenericItemLoadEventArgs(List<BELRELIO.PowerForms.Core.GenericListItem> items)
        {
            this.DataItems = items;
        }
        
        private List<BELRELIO.PowerForms.Core.GenericListItem> _DataItems;
        /// <summary>
        /// Never returns null. If the backing field is null, whether from the parameterless
        /// constructor or from an explicit null assignment, the getter creates an empty list and
        /// stores it. Items added through the getter therefore stay in this object.
        /// </summary>
        public List<BELRELIO.PowerForms.Core.GenericListItem> DataItems
        {
            get
            {
                if (_DataItems == null)
                {
                    _DataItems = new List<BELRELIO.PowerForms.Core.GenericListItem>();
                }

                return _DataItems;
            }
            set
            {
                _DataItems = value;
            }
        }
       
        public System.Exception Error { get; set; }
        
        public object Tag { get; set; }
    }

    public class ColumnHistoryLoadEventArgs
    {
        public ListItemValueHistory[] Result { get; set; }
        public System.Exception Error { get; set; }

        public object Tag { get; set; }
    }
    

    public class GenericItemInsertEventArgs : EventArgs
    {
        public string NewId{get;set;}
        public System.Exception Error { get; set; }
    }

    public class GenericItemUpdateEventArgs : EventArgs
    {
        public System.Exception Error { get; set; }
        public string SPErrorMessage { get; set; }
    }

    public class StringArrayEventArgs : EventArgs
    {
        public System.Exception Error { get; set; }
        public string[] Result { get; set; }
    }
}
