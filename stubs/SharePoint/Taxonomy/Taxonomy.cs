// Stand-in for SharePoint's managed metadata (Microsoft.SharePoint.Taxonomy): the farm file's
// TermStores/TermStore (Id, Name), with TermSet (Id, Name) elements (optionally inside Group elements) holding
// nested Term (Id, Name, IsAvailableForTagging; CustomProperty Key Value) elements. Changes are written by CommitAll.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Xml.Linq;

namespace Microsoft.SharePoint.Taxonomy
{
    public enum StringMatchOption { StartsWith = 0, ExactMatch = 1 }

    public class TaxonomySession
    {
        public TaxonomySession(SPSite site) { Site = site; }

        public SPSite Site { get; private set; }

        public TermStoreCollection TermStores
        {
            // The site is not consulted: every term store in the farm file is listed, whereas
            // SharePoint gives only the stores connected to the site's web application.
            get { return new TermStoreCollection(FarmStore.Child(FarmStore.Root, "TermStores").Elements("TermStore").Select(s => new TermStore(s)).ToList()); }
        }
    }

    public class TermStoreCollection : IEnumerable<TermStore>
    {
        private readonly List<TermStore> stores;

        internal TermStoreCollection(List<TermStore> stores) { this.stores = stores; }

        public int Count { get { return stores.Count; } }

        public TermStore this[int index] { get { return stores[index]; } }

        public TermStore this[string name]
        {
            get
            {
                TermStore store = stores.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
                if (store == null)
                    throw new ArgumentOutOfRangeException("name", "Specified argument was out of the range of valid values.");
                return store;
            }
        }

        public IEnumerator<TermStore> GetEnumerator() { return stores.GetEnumerator(); }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>Term search shared by the store, a term set and a term.</summary>
    internal static class TermSearch
    {
        /// <summary>
        /// Only the Name attribute is matched, and each caller ignores lcid, defaultLabelOnly,
        /// trimDeprecated and excludeKeyword; SharePoint also matches other labels and languages
        /// and can leave out deprecated terms and keywords.
        /// </summary>
        internal static TermCollection Find(IEnumerable<XElement> terms, string termLabel, StringMatchOption option, int resultCollectionSize, bool trimUnavailable)
        {
            IEnumerable<XElement> found = terms.Where(t => option == StringMatchOption.ExactMatch
                ? string.Equals(FarmStore.Attr(t, "Name"), termLabel, StringComparison.OrdinalIgnoreCase)
                : FarmStore.Attr(t, "Name").StartsWith(termLabel ?? "", StringComparison.OrdinalIgnoreCase));
            if (trimUnavailable)
                found = found.Where(t => Term.Available(t));
            if (resultCollectionSize > 0)
                found = found.Take(resultCollectionSize);
            return new TermCollection(found.Select(t => new Term(t)).ToList());
        }
    }

    public class TermStore
    {
        private readonly FarmRef store;

        internal TermStore(XElement element) { store = new FarmRef(element); }

        public Guid Id { get { return new Guid(FarmStore.Attr(store.E, "Id", Guid.Empty.ToString())); } }

        public string Name { get { return FarmStore.Attr(store.E, "Name"); } }

        public TermSet GetTermSet(Guid termSetId)
        {
            XElement set = store.E.Descendants("TermSet").FirstOrDefault(s => FarmStore.Attr(s, "Id") != "" && new Guid(FarmStore.Attr(s, "Id")) == termSetId);
            return set == null ? null : new TermSet(set);
        }

        public TermSetCollection GetTermSets(string termSetName, int lcid)
        {
            // The lcid is ignored here; SharePoint matches the term set name in that language.
            return new TermSetCollection(store.E.Descendants("TermSet").Where(s => string.Equals(FarmStore.Attr(s, "Name"), termSetName, StringComparison.OrdinalIgnoreCase)).Select(s => new TermSet(s)).ToList());
        }

        public TermCollection GetTerms(string termLabel, int lcid, bool defaultLabelOnly, StringMatchOption stringMatchOption, int resultCollectionSize, bool trimUnavailable, bool trimDeprecated, bool excludeKeyword)
        {
            return TermSearch.Find(store.E.Descendants("Term"), termLabel, stringMatchOption, resultCollectionSize, trimUnavailable);
        }

        /// <summary>Writes the term store's changes to the farm file.</summary>
        public void CommitAll()
        {
            lock (FarmStore.Sync)
                FarmStore.Save();
        }

        public override string ToString() { return Name; }
    }

    public class TermSet
    {
        private readonly FarmRef set;

        internal TermSet(XElement element) { set = new FarmRef(element); }

        public Guid Id { get { return new Guid(FarmStore.Attr(set.E, "Id")); } }

        public string Name { get { return FarmStore.Attr(set.E, "Name"); } }

        public TermStore TermStore { get { return new TermStore(set.E.Ancestors("TermStore").First()); } }

        public TermCollection Terms { get { return new TermCollection(set.E.Elements("Term").Select(t => new Term(t)).ToList()); } }

        /// <summary>A new first-level term (kept in the farm file by the store's CommitAll).</summary>
        public Term CreateTerm(string name, int lcid)
        {
            // The lcid is ignored and no other labels are made; SharePoint sets the default label
            // in that language.
            return Term.Create(set.E, name);
        }

        public TermCollection GetTerms(string termLabel, int lcid, bool defaultLabelOnly, StringMatchOption stringMatchOption, int resultCollectionSize, bool trimUnavailable)
        {
            return TermSearch.Find(set.E.Descendants("Term"), termLabel, stringMatchOption, resultCollectionSize, trimUnavailable);
        }
    }

    public class TermSetCollection : IEnumerable<TermSet>
    {
        private readonly List<TermSet> sets;

        internal TermSetCollection(List<TermSet> sets) { this.sets = sets; }

        public int Count { get { return sets.Count; } }

        public TermSet this[int index] { get { return sets[index]; } }

        public IEnumerator<TermSet> GetEnumerator() { return sets.GetEnumerator(); }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class Term
    {
        private readonly FarmRef term;

        internal Term(XElement element) { term = new FarmRef(element); }

        internal static bool Available(XElement term) { return FarmStore.Attr(term, "IsAvailableForTagging", "true").ToLowerInvariant() != "false"; }

        internal static Term Create(XElement parent, string name)
        {
            if (parent.Elements("Term").Any(t => string.Equals(FarmStore.Attr(t, "Name"), name, StringComparison.OrdinalIgnoreCase)))
                throw new InvalidOperationException("There is already a term with the same default label and parent term.");
            var element = new XElement("Term", new XAttribute("Id", Guid.NewGuid()), new XAttribute("Name", name), new XAttribute("IsAvailableForTagging", "true"));
            lock (FarmStore.Sync)
                parent.Add(element);
            return new Term(element);
        }

        public Guid Id { get { return new Guid(FarmStore.Attr(term.E, "Id")); } }

        public string Name { get { return FarmStore.Attr(term.E, "Name"); } }

        public bool IsAvailableForTagging
        {
            get { return Available(term.E); }
            set { term.E.SetAttributeValue("IsAvailableForTagging", value ? "true" : "false"); }
        }

        public Term Parent { get { return term.E.Parent.Name == "Term" ? new Term(term.E.Parent) : null; } }

        public TermSet TermSet { get { return new TermSet(term.E.Ancestors("TermSet").First()); } }

        public TermCollection Terms { get { return new TermCollection(term.E.Elements("Term").Select(t => new Term(t)).ToList()); } }

        public IDictionary<string, string> CustomProperties
        {
            get { return new ReadOnlyDictionary<string, string>(term.E.Elements("CustomProperty").ToDictionary(p => FarmStore.Attr(p, "Key"), p => FarmStore.Attr(p, "Value"))); }
        }

        /// <summary>The names from the first-level term down to this one, joined by ';'.</summary>
        public string GetPath(int lcid)
        {
            return string.Join(";", term.E.AncestorsAndSelf("Term").Reverse().Select(t => FarmStore.Attr(t, "Name")));
        }

        public TermCollection GetTerms(string termLabel, int lcid, bool defaultLabelOnly, StringMatchOption stringMatchOption, int resultCollectionSize, bool trimUnavailable)
        {
            return TermSearch.Find(term.E.Descendants("Term"), termLabel, stringMatchOption, resultCollectionSize, trimUnavailable);
        }

        public override string ToString() { return Name; }
    }

    public class TermCollection : IEnumerable<Term>
    {
        private readonly List<Term> terms;

        internal TermCollection(List<Term> terms) { this.terms = terms; }

        public int Count { get { return terms.Count; } }

        public Term this[int index] { get { return terms[index]; } }

        public Term this[Guid index]
        {
            get
            {
                Term term = terms.FirstOrDefault(t => t.Id == index);
                if (term == null)
                    throw new ArgumentOutOfRangeException("index", "Specified argument was out of the range of valid values.");
                return term;
            }
        }

        public IEnumerator<Term> GetEnumerator() { return terms.GetEnumerator(); }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
