/*
 * Holds one source-to-target list and view mapping as bindable string properties, and fills them
 * in by two chained asynchronous list lookups. Resolve loads the list named or identified by
 * ListIdOrName at the address FormTemplate.GetUrl gives for Url, records its title, id and
 * matching view, and on success calls ResolveNewLists. ResolveNewLists loads a list with the same
 * title at the address mapped from NewUrl. Each lookup adds one to parentForm.ServicesRunning
 * before it starts and subtracts one when it completes, so parentForm must be set before either
 * call. A failed lookup writes the marker "[ERROR]" into the affected fields.
 */
using System;
using System.ComponentModel;
using System.Linq;
using BELRELIO.PowerForms.Lib;

namespace BELRELIO.PowerForms
{
    public class MigrationItem : INotifyPropertyChanged
    {
        /// <summary>
        /// Shared counter owner for pending lookups; a null value makes Resolve throw at the
        /// increment, before any load starts.
        /// </summary>
        public MigrateCustomization parentForm;
        /// <summary>
        /// Only used to turn Url and NewUrl into the address passed to the loader.
        /// </summary>
        private FormTemplate FormTemplate;
        public event PropertyChangedEventHandler PropertyChanged;

        public MigrationItem(FormTemplate template)
        {            
            this.FormTemplate = template;            
        }

        string _Source = "";
        public string Source
        {
            get { return _Source; }
            set { _Source = value; OnPropertChanged("Source"); }
        }

        string _Type = "";
        public string Type
        {
            get { return _Type; }
            set { _Type = value; OnPropertChanged("Type"); }
        }

        string _Url = "";
        public string Url
        {
            get { return _Url; }
            set { _Url = value; OnPropertChanged("Url"); }
        }

        string _ListIdOrName="";
        public string ListIdOrName
        {
            get { return _ListIdOrName; }
            set { _ListIdOrName = value; OnPropertChanged("ListIdOrName"); }
        }

        string _ListId="";
        public string ListId
        {
            get { return _ListId; }
            set { _ListId = value; OnPropertChanged("ListId"); }
        }

        string _ListName="";
        public string ListName
        {
            get { return _ListName; }
            set { _ListName = value; OnPropertChanged("ListName"); }
        }

        string _ViewIdOrName="";
        public string ViewIdOrName
        {
            get { return _ViewIdOrName; }
            set { _ViewIdOrName = value; OnPropertChanged("ViewIdOrName"); }
        }

        string _ViewId="";
        public string ViewId
        {
            get { return _ViewId; }
            set { _ViewId = value; OnPropertChanged("ViewId"); }
        }

        string _ViewName="";
        public string ViewName
        {
            get { return _ViewName; }
            set { _ViewName = value; OnPropertChanged("ViewName"); }
        }

        string _NewUrl = "";
        public string NewUrl
        {
            get { return _NewUrl; }
            set { _NewUrl = value; OnPropertChanged("NewUrl"); }
        }

        string _NewListName="";
        public string NewListName
        {
            get { return _NewListName; }
            set { _NewListName = value; OnPropertChanged("NewListName"); }
        }

        string _NewViewName = "";
        public string NewViewName
        {
            get { return _NewViewName; }
            set { _NewViewName = value; OnPropertChanged("NewViewName"); }
        }

        string _NewListId="";
        public string NewListId
        {
            get { return _NewListId; }
            set { _NewListId = value; OnPropertChanged("NewListId"); }
        }
        
        string _NewViewId = "";
        public string NewViewId
        {
            get { return _NewViewId; }
            set { _NewViewId = value; OnPropertChanged("NewViewId"); }
        }

        /// <summary>
        /// Defaults to an empty string rather than null, like the string fields above.
        /// </summary>
        object _Tag = "";
        public object Tag
        {
            get { return _Tag; }
            set { _Tag = value; OnPropertChanged("Tag"); }
        }

        /// <summary>
        /// Every setter calls this, even when the value is unchanged, so bound views refresh on
        /// each assignment; with no subscriber nothing is raised.
        /// </summary>
        private void OnPropertChanged(string propertyName)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }

        public void Resolve()
        {
            ListInfoLoader loader = new ListInfoLoader();
            // The handler is attached before LoadListInfo is called, so a completion raised during
            // that call is still handled.
            loader.ListInfoLoadingCompleted += (s, e) =>
                {
                    if (e.Error==null && e.List!=null)
                    {
                        ListName = e.List.Title;
                        ListId = e.List.ID;
                        // Shows the source title as the target name until ResolveNewLists replaces
                        // it with the found title or "[ERROR]".
                        NewListName = ListName;
                        if (!string.IsNullOrEmpty(ViewIdOrName))
                        {
                            // Matches the view name exactly, or the view ID ignoring case, so
                            // "{ABC}" finds a view whose ID is "{abc}".
                            var view = e.List.Views.FirstOrDefault(a => a.Name==ViewIdOrName || a.ID.ToLower()==ViewIdOrName.ToLower());
                            if (view != null)
                            {
                                ViewName = view.Name;
                                ViewId = view.ID;
                                // Seeding NewViewName is what makes ResolveNewLists look for a
                                // view of that name in the target list.
                                NewViewName = ViewName;
                            }
                            else
                            {
                                // A missing view does not stop the list result: ResolveNewLists
                                // still runs, and the target view is searched only if NewViewName
                                // was already set.
                                ViewName = "[ERROR]";
                                ViewId = "[ERROR]";
                            }
                        }
                        // The chained call raises ServicesRunning before this handler lowers it,
                        // so the count stays above zero between the two lookups.
                        ResolveNewLists();
                    }
                    else
                    {
                        ListId = "[ERROR]";
                        ListName = "[ERROR]";
                        
                        // When no view was requested, the view fields are cleared instead of
                        // marked as errors.
                        if (!string.IsNullOrEmpty(ViewIdOrName))
                        {
                            ViewName = "[ERROR]";
                            ViewId = "[ERROR]";
                        }
                        else
                        {
                            ViewName = "";
                            ViewId = "";
                        }
                    }
                    parentForm.ServicesRunning -= 1;
                };
            // Counted before the load starts, so the pending lookup is included while it runs.
            parentForm.ServicesRunning += 1;
            loader.LoadListInfo(FormTemplate.GetUrl(Url), ListIdOrName);
        }
        public void ResolveNewLists()
        {
            ListInfoLoader loader = new ListInfoLoader();
            loader.ListInfoLoadingCompleted += (s, e) =>
            {
                if (e.Error == null && e.List != null)
                {
                    NewListName = e.List.Title;
                    NewListId = e.List.ID;
                    // An empty NewViewName means no target view is wanted, so only the list fields
                    // are filled.
                    if (!string.IsNullOrEmpty(NewViewName))
                    {
                        // Unlike the source lookup, the target view is matched by exact name only,
                        // never by ID.
                        var view = e.List.Views.FirstOrDefault(a => a.Name == NewViewName);
                        if (view != null)
                        {
                            NewViewName = view.Name;
                            NewViewId = view.ID;
                        }
                        else
                        {
                            NewViewName = "[ERROR]";
                            NewViewId = "[ERROR]";
                        }
                    }
                }
                else
                {
                    NewListId = "[ERROR]";
                    NewListName = "[ERROR]";

                    // As in Resolve, view fields are marked "[ERROR]" only when a view name was
                    // expected.
                    if (!string.IsNullOrEmpty(NewViewName))
                    {
                        NewViewName = "[ERROR]";
                        NewViewId = "[ERROR]";
                    }
                    else
                    {
                        NewViewName = "";
                        NewViewId = "";
                    }
                }
                parentForm.ServicesRunning -= 1;
            };
            parentForm.ServicesRunning += 1;
            // Looks up the target by the source list's resolved title: a source list titled
            // "Tasks" is searched for as "Tasks" under the address mapped from NewUrl.
            loader.LoadListInfo(FormTemplate.GetUrl(NewUrl), ListName);
        }
    }
}
