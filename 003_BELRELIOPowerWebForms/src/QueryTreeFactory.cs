/*
 * Turns an ordered list of SearchSpec conditions into a tree whose GetQuery output is nested CAML
 * And/Or XML. Each spec's Clause is the operator joining it to the next spec, and its parenthesis
 * flags mark groups. CreateQueryTree copies and balances the specs, then builds a left-deep chain
 * of ClauseNodes, peeling blocks off with ParseNode and GetFirstSpecBlock. Runs joined by AND form
 * one operand, so AND binds tighter than OR.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Xml.Serialization;

namespace BELRELIO.PowerWebForms
{
    public static class QueryTreeFactory
    {
        public static IQueryTree CreateQueryTree(List<SearchSpec> specs)
        {
            // Empty input gives null; a single spec becomes a leaf without copying.
            if (specs == null || specs.Count==0) return null;
            if (specs.Count == 1)
                return new SpecNode(specs.FirstOrDefault());

            // Copies first because the next steps clear parenthesis flags in place, which would
            // otherwise change the caller's specs.
            List<SearchSpec> newSpecs = CloneSpecs(specs);
            CheckAndFixParenthesis(newSpecs);
            if (GetSpecBlockCount(newSpecs) == 1) StripOuterParenthesis(newSpecs);

            ClauseNode thisClause = new ClauseNode();

            // The first block's trailing Clause joins it to what follows. For A(AND) B(OR) C,
            // ChildLeft is A and Clause is AND.
            thisClause.ChildLeft = ParseNode(newSpecs, out newSpecs,true);
            thisClause.Clause = thisClause.ChildLeft.UnusedClause;
            
            do
            {
                // Each pass sets the next operand as ChildRight. If specs remain, this node
                // becomes the left child of a new root. In the example, B ends in OR, so C is
                // joined above it, giving Or(And(A,B),C).
                thisClause.ChildRight = ParseNode(newSpecs,out newSpecs,false);
                thisClause.UnusedClause=thisClause.ChildRight.UnusedClause;
                if(newSpecs.Count>0)
                {
                    ClauseNode lastClause=thisClause;
                    thisClause=new ClauseNode();
                    thisClause.ChildLeft=lastClause;
                    thisClause.Clause=lastClause.UnusedClause;
                }
            }
            while (newSpecs.Count>0);

            return thisClause;

        }

        public static IQueryTree ParseNode(List<SearchSpec> specs, out List<SearchSpec> specsOut,bool forceParsing)
        {
            // Removes the first operand from specs and leaves the rest in specsOut. Forced parsing
            // takes exactly one block. Otherwise, blocks keep being taken while the last one ends
            // in AND and specs remain, so for A(OR) B(AND) C the right operand is And(B,C).
            specsOut = new List<SearchSpec>();

            List<SearchSpec> newSpecs = new List<SearchSpec>();
            if (forceParsing)
            {
                newSpecs = GetFirstSpecBlock(specs, out specsOut);
            }
            else
            {
                specsOut.AddRange(specs);

                List<SearchSpec> tempSpecs = null;
                do
                {

                    tempSpecs = GetFirstSpecBlock(specsOut, out specsOut);
                    newSpecs.AddRange(tempSpecs);
                } while (specsOut.Count > 0 && (CreateQueryTree(tempSpecs)).UnusedClause == "AND");
              
               
            }

            return CreateQueryTree(newSpecs);
        }

        public static List<SearchSpec> StripOuterParenthesis(List<SearchSpec> specs)
        {
            // Acts only when one block spans the whole list and the first spec opens it; the last
            // spec then holds the matching close.
            if (GetSpecBlockCount(specs) == 1 && specs[0].LeftParenthesis)
			{
                specs[0].LeftParenthesis=false;
                specs[specs.Count-1].RightParenthesis=false;
			}

            return specs;
 
        }


        public static List<SearchSpec> CheckAndFixParenthesis(List<SearchSpec> specs)
        {
            // The forward pass clears right flags that would close more groups than have been
            // opened so far. The backward pass clears left flags that are never closed. Example:
            // (A, B), C) loses only the right flag on C.
            int leftParCount = 0, rightParCount = 0;
           for(int i=0; i<specs.Count();i++)
           {
               SearchSpec thisSpec=specs[i];
               if(thisSpec.LeftParenthesis) leftParCount++;
               if(thisSpec.RightParenthesis) rightParCount++;

               if(leftParCount<rightParCount)
               {
                   rightParCount--;
                   thisSpec.RightParenthesis=false;
               }
               
           }

           leftParCount = 0; rightParCount = 0;
           for (int i = specs.Count() - 1; i >= 0; i--)
           {
               SearchSpec thisSpec = specs[i];
               if (thisSpec.LeftParenthesis) leftParCount++;
               if (thisSpec.RightParenthesis) rightParCount++;

               if (rightParCount < leftParCount)
               {
                   leftParCount--;
                   thisSpec.LeftParenthesis = false;
               }

           }

           return specs;

        }

        public static List<SearchSpec> CloneSpecs(List<SearchSpec> subSpecs)
        {
            // Also copies the parenthesis flags, which SearchSpec.Clone leaves false.
            List<SearchSpec> newSpecs = new List<SearchSpec>();
            for (int i = 0; i < subSpecs.Count(); i++)
            {
                SearchSpec newSpec = subSpecs[i].Clone();
                newSpec.FieldValue = subSpecs[i].FieldValue;
                newSpec.LeftParenthesis=subSpecs[i].LeftParenthesis;
                newSpec.RightParenthesis=subSpecs[i].RightParenthesis;
                newSpecs.Add(newSpec);
            }

            return newSpecs;        
        }


        public static int GetSpecBlockCount(List<SearchSpec> specs)
        {
            // Counts the specs after which the running depth is zero. For example, (A, B), C gives
            // depths 1, 0, 0 and therefore 2 blocks.
            int parCount = 0, blockCount=0;
            for (int i = 0; i < specs.Count; i++)
            {
                SearchSpec thisSpec = specs[i];
                if (thisSpec.LeftParenthesis)  parCount++;
                if (thisSpec.RightParenthesis) parCount--;

                if(parCount==0) blockCount++;
            }
            
            return blockCount;

        }

        public static List<SearchSpec> GetFirstSpecBlock(List<SearchSpec> specs, out List<SearchSpec> specsOut)
        {
            // Returns the same spec objects, up to where the depth first returns to zero, and puts
            // the rest in specsOut. If the depth never returns to zero, all specs form the block.
            int lpCount = 0;
            List<SearchSpec> subSpecs = new List<SearchSpec>();
            specsOut = new List<SearchSpec>();
            for (int i = 0; i < specs.Count; i++)
            {
                SearchSpec thisSpec = specs[i];
                if (thisSpec.LeftParenthesis)  lpCount++;
                if (thisSpec.RightParenthesis)  lpCount--;

                subSpecs.Add(thisSpec);

                if (lpCount == 0)
                {
                    for(int j=i+1; j<specs.Count;j++)
                        specsOut.Add(specs[j]);
                   
                    return subSpecs;
                }
                   
            }

            return subSpecs;

        }

    }

    public class SpecNode:IQueryTree
    {
        public SearchSpec Specification;
        public string GetQuery()
        {
            // The In operator goes through GetInQuery, which may split a long value list into
            // several Or-joined conditions.
            if (Specification.Operator == "In") return Specification.GetInQuery();
            return Specification.GetFieldXmlSpec();
        }

        public SpecNode(SearchSpec spec)
        {
            Specification = spec;
        }
        public string UnusedClause
        {
            get
            {
                // The spec's Clause, which the factory reads to join this leaf to the next
                // operand.
                return Specification.Clause;
            }
           
        }
    }

    public class ClauseNode:IQueryTree
    {
        public IQueryTree ChildLeft=null;
        public IQueryTree ChildRight=null;

        public override string ToString()
        {
            return string.Format("{0} {1}", base.ToString(), (this.Clause==null) ? "" : this.Clause.ToString());
        }

        public string Clause {get; set;}
        public string UnusedClause {get; set;}

        /// <summary>
        /// A null Clause throws only after both children have rendered. Any Clause other than the
        /// exact string AND renders as Or.
        /// </summary>
        public string GetQuery()
        {
            string leftQuery="";
            string rightQuery="";

            if(ChildLeft!=null) leftQuery=ChildLeft.GetQuery();
            if(ChildRight!=null) rightQuery=ChildRight.GetQuery();

            if(Clause==null)  throw new InvalidOperationException();

            string strClause=(Clause=="AND" ? "And" : "Or");
            return string.Format("<{0}>{1}{2}</{3}>",strClause, leftQuery, rightQuery, strClause);

                        
        }

    }



}
