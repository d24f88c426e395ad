/*
 * Wraps SharePoint managed-metadata calls: it creates a term in a term set, and lists terms either
 * from one term set (optionally below an anchor term, optionally filtered by label) or from a
 * whole term store. Each public method opens an SPSite from the given URL, builds a
 * TaxonomySession on it, resolves the term store and term set, and turns each returned Term into a
 * ListItem with ID, Name, Path, parent, term set and tagging-flag values. The two internal helpers
 * accept a term set GUID string or a term set name, trying the GUID parse first. Public methods
 * catch exceptions, log them through Utils.Error and return the message in ErrorMessage, but the
 * two listing methods can also return plain null.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Taxonomy;

namespace BELRELIO.PowerWebForms
{
    public static class TaxonomyHelper
    {
        /// <summary>
        /// Success is true only after the term is created and the store committed; an unknown
        /// store, an unresolved term set or any API error comes back as Success false with the
        /// exception message, not as a thrown exception.
        /// </summary>
        public static BoolResult CreateTerm(string url, string termStoreName, string termSetIdOrName, string termName, bool IsAvailableForTagging)
        {
            Utils.Debug("CreateTerm: url=" + url + ", termStore=" + termStoreName + ", termSetIdOrName=" + termSetIdOrName + " , term=" + termName);
            try
            {
                // The language id from Utils.GetLCID is the language of the new term's name label.
                int lcId = Utils.GetLCID();
                Utils.Debug("CreateTerm LCID=" + lcId.ToString());
                using (SPSite site = new SPSite(url))
                {
                    TaxonomySession session = new TaxonomySession(site);
                    TermStore termStore = null;
                    // The store lookup is wrapped so the error message names the store that could
                    // not be read, with the inner message appended.
                    try
                    {
                        termStore = session.TermStores[termStoreName];
                    }
                    catch (Exception exInner)
                    {
                        throw new Exception("Could not get TermStore with name " + termStoreName + ". Details: " + exInner.Message);
                    }
                    // termSetIdOrName may be a GUID string or a term set name, resolved only
                    // within this store; a null result is turned into an exception so the caller
                    // receives an error message.
                    TermSet termSet = GetTermSetByIdOrNameAndStore(session, termSetIdOrName, termStore);
                    if (termSet == null)
                    {
                        throw new Exception("Could not find term set " + termSetIdOrName);
                    }
                    // Creating the term and setting its tagging flag only change the pending state
                    // of the term store; CommitAll is what saves them, so skipping or reordering
                    // it loses the new term.
                    Term t = termSet.CreateTerm(termName, lcId);
                    t.IsAvailableForTagging = IsAvailableForTagging;
                    termStore.CommitAll();
                    return new BoolResult() { Success = true, ErrorMessage = "" };
                }
            }
            catch (Exception ex)
            {
                Utils.Error("Taxonomy.CreateTerm ERROR : " + ex.Message);
                return new BoolResult() { Success = false, ErrorMessage = ex.Message };
            }
        }

        /// <summary>
        /// Lists one term set's terms as ListItems. With termString empty it walks the whole tree
        /// under the set (or under the anchor term, which itself is not listed); with termString
        /// given it returns only the matching terms, without descendants. maxTerms above zero caps
        /// the count. When no term set is resolved the method returns null rather than an error
        /// result.
        /// </summary>
        public static ListItemCollectionResult GetTermsByTermSet(string url, string termStore, string termSetIdOrName, string anchorId, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging)
        {
            Utils.Debug("GetTermSetByTermSetName: url=" + url + ", termStore=" + termStore + ", termSetIdOrName=" + termSetIdOrName);
            try
            {
                int lcId = Utils.GetLCID();
                Utils.Debug("GetTermsByTermSet LCID=" + lcId.ToString());
                using (SPSite site = new SPSite(url))
                {
                    bool TermAvailableForTagging = onlyTermsAvailableForTagging;
                    TaxonomySession session = new TaxonomySession(site);
                    Utils.Debug("GetTermSetByTermSet: session=" + (session == null ? "NULL" : session.ToString()));
                    TermStore termeStore = null;
                    TermSet termSet = null;
                    try
                    {
                        // Without a store name the term set is searched in every store and its own
                        // TermStore is used; if none is found the first store is taken only for
                        // the log line, termSet stays null and the method ends with null.
                        if (string.IsNullOrEmpty(termStore))
                        {
                            Utils.Debug("GetTermSetByTermSet: TermStore not provided. Retrieving from TermSet");
                            termSet = GetTermSetByIdOrName(session, termSetIdOrName);
                            if (termSet != null)
                            {
                                termeStore = termSet.TermStore;
                            }
                            else
                            {
                                termeStore = session.TermStores[0];
                            }
                        } 
                        else
                        {
                            // With a store name the same GUID-or-name rule as
                            // GetTermSetByIdOrNameAndStore is applied inline: a failed GUID parse
                            // leaves Guid.Empty, so the value is searched as a name and the first
                            // matching term set is taken.
                            termeStore = session.TermStores[termStore];
                            Guid termSetGUID = Guid.Empty;
                            try
                            {
                                termSetGUID = new Guid(termSetIdOrName);
                            }
                            catch { }
                            if (!termSetGUID.Equals(Guid.Empty))
                            {
                                termSet = termeStore.GetTermSet(termSetGUID);
                            }
                            else
                            {
                                TermSetCollection sets = termeStore.GetTermSets(termSetIdOrName, Utils.GetLCID());
                                if (sets.Count > 0)
                                {
                                    termSet = sets[0];
                                }
                            }
                        }
                    } catch
                    {
                        throw new InvalidOperationException("termStore: " + termStore + " does not exist"); 
                    }
                    Utils.Debug("GetTermSetByTermSet: store=" + (termeStore == null ? "NULL" : termeStore.ToString()));
                    if (termSet != null)
                    {
                        // Without exactMatch, label matching is by prefix: a termString of "Fin"
                        // would match a term labelled "Finance".
                        StringMatchOption stringMatchOption = exactMatch ? StringMatchOption.ExactMatch : StringMatchOption.StartsWith;
                        TermCollection terms = termSet.Terms;
                        Utils.Debug("GetTermSetByTermSet: TermSet FirstLevel Nodes : " + terms.Count.ToString());
                        List<ListItem> items;
                        if (!string.IsNullOrEmpty(anchorId))
                        {
                            Utils.Debug("GetTermSetByTermSet: AnchorId provided : " + anchorId);
                            // The anchor is looked up by GUID in the term set's top-level Terms
                            // collection; anchorId must be a valid GUID string, since new Guid
                            // throws otherwise and the outer catch reports the error.
                            Term t = termSet.Terms[new Guid(anchorId)];
                            terms = t.Terms;
                            if (!string.IsNullOrEmpty(termString))
                            {
                                // maxTerms is passed as the result size and the tagging flag as
                                // the trim option, so the search result may already be limited and
                                // filtered before the loop below.
                                terms = t.GetTerms(termString, lcId, false, stringMatchOption, maxTerms, TermAvailableForTagging);
                            }
                            Utils.Debug("GetTermSetByTermSet: Terms (Anchor) found : " + terms.Count.ToString());
                        } 
                        else 
                        {
                            if (!string.IsNullOrEmpty(termString))
                            {
                                terms = termSet.GetTerms(termString, lcId, false, stringMatchOption, maxTerms, TermAvailableForTagging);
                            }
                            Utils.Debug("GetTermSetByTermSet: Terms found : " + terms.Count.ToString());
                        }
                        items = new List<ListItem>();
                        foreach (Term s in terms)
                        {
                            // The tagging filter only hides the term itself; its descendants are
                            // still walked below, so taggable children of an untaggable term are
                            // listed.
                            if (!TermAvailableForTagging || s.IsAvailableForTagging)
                            {
                                ListItem li = new ListItem();
                                li.SetValue("ID", s.Id.ToString());
                                li.SetValue("Name", s.Name);
                                li.SetValue("Path", s.GetPath(lcId));
                                // ParentID and ParentName are preset to empty so every item
                                // carries these keys, even a term with no parent term.
                                li.SetValue("ParentID", "");
                                if (s.Parent != null)
                                {
                                    li.SetValue("ParentID", s.Parent.Id.ToString());
                                }
                                li.SetValue("ParentName", "");
                                if (s.Parent != null)
                                {
                                    li.SetValue("ParentName", s.Parent.Name);
                                }
                                li.SetValue("TermSetID", s.TermSet.Id.ToString());
                                li.SetValue("TermSetName", s.TermSet.Name);
                                li.SetValue("TermAvailableForTagging", s.IsAvailableForTagging ? "1" : "0");
                                // Custom properties are copied only for terms from this loop;
                                // GetSubTerms does not copy them, so descendant items have no
                                // CustomProperty_ keys.
                                foreach (KeyValuePair<string, string> k in s.CustomProperties)
                                {
                                    li.SetValue("CustomProperty_" + k.Key, k.Value);
                                }
                                items.Add(li);
                            }
                            // Descendants are added only when listing without a search text, each
                            // subtree right after its parent term, giving depth-first order.
                            if (string.IsNullOrEmpty(termString))
                            {
                                items.AddRange(GetSubTerms(s, TermAvailableForTagging));
                            }
                        }
                        List<ListItem> sendItems = new List<ListItem>();
                        // The cap is applied after the tree walk, so with maxTerms 2 and items [A,
                        // A1, B] only A and its child A1 are returned; zero or a negative maxTerms
                        // keeps every item.
                        if (maxTerms > 0 && items.Count > maxTerms)
                        {
                            for (int j = 0; j < maxTerms; j++)
                            {
                                sendItems.Add(items[j]);
                            }
                        }
                        else
                        {
                            sendItems.AddRange(items);
                        }
                        return new ListItemCollectionResult() { ListItems = items == null ? null : sendItems.ToArray(), ErrorMessage = "" };
                    }
                    else
                    {
                        // No term set was resolved; control falls through to the final return of
                        // null, so callers must test the result for null as well as ErrorMessage.
                        Utils.Debug("GetTermSetByTermSet: No TermSet found");
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.Error("Taxonomy.GetTermsByTermSetName ERROR : " + ex.Message);
                return new ListItemCollectionResult() { ListItems = null, ErrorMessage = ex.Message };
            }
            return null;
        }

        /// <summary>
        /// Recursively lists every descendant of t depth-first, each child followed by its own
        /// subtree; t itself is never added. Parent and term set values come from t, the direct
        /// parent. A term failing the tagging filter is skipped, but its children are still
        /// visited.
        /// </summary>
        static List<ListItem> GetSubTerms(Term t, bool OnlyAvailableForTagging)
        {
            int lcId = Utils.GetLCID();
            List<ListItem> items = new List<ListItem>();
            if (t.Terms.Count > 0)
            {
                foreach (Term s in t.Terms)
                {
                    if (!OnlyAvailableForTagging || s.IsAvailableForTagging)
                    {
                        ListItem li = new ListItem();
                        li.SetValue("ID", s.Id.ToString());
                        li.SetValue("Name", s.Name);
                        li.SetValue("Path", s.GetPath(lcId));
                        li.SetValue("ParentID", t.Id.ToString());
                        li.SetValue("ParentName", t.Name);
                        li.SetValue("TermSetID", t.TermSet.Id.ToString());
                        li.SetValue("TermSetName", t.TermSet.Name);
                        li.SetValue("TermAvailableForTagging", s.IsAvailableForTagging ? "1" : "0");
                        items.Add(li);
                    }
                    items.AddRange(GetSubTerms(s, OnlyAvailableForTagging));
                }
            }
            return items;
        }

        /// <summary>
        /// Searches one whole term store by label and lists the matches flat, with no descendants
        /// and no custom properties. maxTerms only goes to the store's GetTerms call; no further
        /// cap is applied here. null is returned only when GetTerms yields null.
        /// </summary>
        public static ListItemCollectionResult GetAllTerms(string url, string termStore, string termString, int maxTerms, bool exactMatch, bool onlyTermsAvailableForTagging)
        {
            Utils.Debug("GetTermsStartingWith: url=" + url + ", termStore=" + termStore + ", termString=" + termString);
            try
            {
                int lcId = Utils.GetLCID();
                Utils.Debug("GetAllTerms LCID=" + lcId.ToString());
                using (SPSite site = new SPSite(url))
                {
                    TaxonomySession session = new TaxonomySession(site);
                    bool TermAvailableForTagging = onlyTermsAvailableForTagging;
                    TermStore termeStore = null;
                    try
                    {
                        // An empty store name picks the first store of the session; any failure
                        // while picking a store is reported with the same does-not-exist message.
                        if (string.IsNullOrEmpty(termStore))
                        {
                            termeStore = session.TermStores[0];
                        }
                        else
                        {
                            termeStore = session.TermStores[termStore];
                        }
                    }
                    catch
                    {
                        throw new InvalidOperationException("termStore: " + termStore + " does not exist");
                    }
                    StringMatchOption stringMatchOption = exactMatch ? StringMatchOption.ExactMatch : StringMatchOption.StartsWith;
                    // exactMatch chooses between exact and prefix matching on the label, as in
                    // GetTermsByTermSet, and the tagging flag is passed through as the trim
                    // option.
                    TermCollection terms = termeStore.GetTerms(termString, lcId, false, stringMatchOption, maxTerms, TermAvailableForTagging, true, false);
                    if (terms != null)
                    {
                        List<ListItem> items = new List<ListItem>();
                        foreach (Term s in terms)
                        {
                            // Terms are re-checked against the tagging filter even after the store
                            // call; each kept term gets the same keys as in GetTermsByTermSet,
                            // with empty parent values for a term with no parent term.
                            if (!TermAvailableForTagging || s.IsAvailableForTagging)
                            {
                                ListItem li = new ListItem();
                                li.SetValue("ID", s.Id.ToString());
                                li.SetValue("Name", s.Name);
                                li.SetValue("Path", s.GetPath(lcId));
                                li.SetValue("ParentID", "");
                                if (s.Parent != null)
                                {
                                    li.SetValue("ParentID", s.Parent.Id.ToString());
                                }
                                li.SetValue("ParentName", "");
                                if (s.Parent != null)
                                {
                                    li.SetValue("ParentName", s.Parent.Name);
                                }
                                li.SetValue("TermSetID", s.TermSet.Id.ToString());
                                li.SetValue("TermSetName", s.TermSet.Name);
                                li.SetValue("TermAvailableForTagging", s.IsAvailableForTagging ? "1" : "0");
                                items.Add(li);
                            }
                        }
                        return new ListItemCollectionResult() { ListItems = items == null ? null : items.ToArray(), ErrorMessage = "" };
                    }
                }
            }
            catch (Exception ex)
            {
                Utils.Error("Taxonomy.GetTermsStartingWith ERROR : " + ex.Message);
                return new ListItemCollectionResult() { ListItems = null, ErrorMessage = ex.Message };
            }
            return null;
        }

        /// <summary>
        /// Resolves a term set inside one store: a string that parses as a GUID is looked up only
        /// by id, anything else as a name in the language from Utils.GetLCID, taking the first
        /// match. Returns null when nothing matches; a failed parse is swallowed and simply selects
        /// the name lookup. The session argument is not used.
        /// </summary>
        internal static TermSet GetTermSetByIdOrNameAndStore(TaxonomySession session, string TermSetidOrName, TermStore store)
        {
            TermSet termSet = null;
            Guid termSetGUID = Guid.Empty;
            try
            {
                termSetGUID = new Guid(TermSetidOrName);
            }
            catch { }
            if (!termSetGUID.Equals(Guid.Empty))
            {
                termSet = store.GetTermSet(termSetGUID);
                if (termSet != null)
                {
                    return termSet;
                }
                else
                {
                    return null;
                }
            }
            else
            {
                TermSetCollection sets = store.GetTermSets(TermSetidOrName, Utils.GetLCID());
                if (sets.Count > 0)
                {
                    return sets[0];
                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// Same GUID-or-name rule, but it tries every store of the session in order and returns the
        /// first hit; for a name, the first store holding any matching set wins even if later
        /// stores also hold one. Returns null when no store matches.
        /// </summary>
        internal static TermSet GetTermSetByIdOrName(TaxonomySession session, string idOrName)
        {
            TermSet termSet = null;
            Guid termSetGUID = Guid.Empty;
            try
            {
                termSetGUID = new Guid(idOrName);
            }
            catch { }
            if (!termSetGUID.Equals(Guid.Empty))
            {
                foreach (TermStore store in session.TermStores)
                {
                    termSet = store.GetTermSet(termSetGUID);
                    if (termSet != null)
                    {
                        return termSet;
                    }
                }
                return null;
            }
            else
            {
                foreach (TermStore store in session.TermStores)
                {
                    TermSetCollection sets = store.GetTermSets(idOrName, Utils.GetLCID());
                    if (sets.Count > 0)
                    {
                        return sets[0];
                    }
                }
                return null;
            }
        }
    }
}
