using System;

namespace BELRELIO.PowerWebForms
{
    /// <summary>
    /// A node of the tree QueryTreeFactory builds from search conditions: a single condition
    /// (SpecNode) or two subtrees joined by a clause (ClauseNode).
    /// </summary>
    public interface IQueryTree
    {
        /// <summary>
        /// The CAML of this subtree, without the surrounding Where.
        /// </summary>
        string GetQuery();

        /// <summary>
        /// The clause (AND/OR) left over for joining this subtree to the next one.
        /// </summary>
        string UnusedClause { get; }
    }
}
