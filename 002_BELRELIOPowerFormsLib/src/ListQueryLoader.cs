using System;
using System.Linq;
using BELRELIO.PowerForms.Core;
using BELRELIO.PowerForms.Lib.WSData;
using SearchSpec = BELRELIO.PowerForms.Core.SearchSpec;
using ListQuery = BELRELIO.PowerForms.Core.ListQuery;

namespace BELRELIO.PowerForms.Lib
{
    /// <summary>
    /// Runs a list query on the server: its criteria (with the form's values put in) against its
    /// list and view, returning its attributes, or the grouped sums when it aggregates.
    /// </summary>
    public class ListQueryLoader
    {
        public ListQuery Query { get; private set; }

        /// <summary>
        /// Set by the caller when a newer query supersedes this one; the result still arrives.
        /// </summary>
        public bool Ignore { get; set; }

        public event EventHandler<GenericItemLoadEventArgs> LoadCompleted;

        public ListQueryLoader(ListQuery query)
        {
            Query = query;
        }

        public void Load(IFormTemplate template)
        {
            SearchSpec[] criteria = Query.Criteria.ToArray();
            if (template != null)
            {
                criteria = template.FixCriteria(criteria);
            }
            WSData.SearchSpec[] specs = criteria.Select(Utils.GetServerSearchSpecFromSearchSpec).ToArray();

            DataServicesSoapClient client = DataLoader.CreateClient();
            if (Query.GroupByFields.Count > 0 || Query.SummaryFields.Count > 0)
            {
                client.LoadAggregatedCompleted += (s, e) => OnLoaded(e.Error, e.Error == null ? e.Result : null);
                client.LoadAggregatedAsync(Query.Url, Query.ListId, specs, Query.GroupByFields.ToArray(), Query.SummaryFields.ToArray(), Query.ViewId, Query.SortField, Query.SortAscending);
            }
            else
            {
                client.LoadCompleted += (s, e) => OnLoaded(e.Error, e.Error == null ? e.Result : null);
                client.LoadAsync(Query.Url, Query.ListId, specs, Query.Attributes.ToArray(), Query.ViewId, Query.SortField, Query.SortAscending, Query.MaxRows);
            }
        }

        private void OnLoaded(Exception error, ListItemCollectionResult result)
        {
            error = DataLoader.GetError(error, error == null ? result.ErrorMessage : null);
            if (LoadCompleted != null)
            {
                LoadCompleted(this, new GenericItemLoadEventArgs(error == null ? DataLoader.ToGenericItems(result.ListItems) : null) { Error = error });
            }
        }
    }
}
