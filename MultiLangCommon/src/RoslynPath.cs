/*
 * Records where a Roslyn syntax node sits as a root-first list of child-node indexes, so the node
 * can be found again in the same or another tree. PathFromNode builds the list by climbing
 * parents, and NodeFromPath walks back down from the root. NodeFromPath returns null if the node
 * it reaches has a different RawKind from the one stored. AppendPathInSubtree, RemoveLeaf and
 * AddLeafWithIndex edit the path in place, and each resets the expected kind. IsSameAs and
 * StartsWith compare indexes only.
 */
using Microsoft.CodeAnalysis;
using System;
using System.Collections.Generic;
using System.Linq;

namespace MultiLangCommon
{
    public class RoslynPath
    {
        /// <summary>
        /// Each step indexes the parent's ChildNodes(), which counts nodes only, not tokens or
        /// trivia.
        /// </summary>
        private List<RoslynPathItem> _path;
        /// <summary>
        /// Kind the target node must have; NodeFromPath rejects any node whose kind differs.
        /// </summary>
        private int _NodeRawKind;

        /// <summary>
        /// For a root node the loop never runs, so the path is empty and NodeFromPath returns the
        /// root.
        /// </summary>
        public static RoslynPath PathFromNode(SyntaxNode node)
        {
            RoslynPath path = new RoslynPath();
            SyntaxNode CurrentNode = node;
            SyntaxNode Parent;
            while (CurrentNode.Parent != null)
            {
                Parent = CurrentNode.Parent;
                path.AddStep(Parent, CurrentNode);
                CurrentNode = Parent;
            }
            path._NodeRawKind = node.RawKind;
            return path;
        }

        public RoslynPath()
        {
            _path = new List<RoslynPathItem>();
        }

        public SyntaxNode NodeFromPath(SyntaxTree tree)
        {
            SyntaxNode node = tree.GetRoot();
            // Stops at the first index that is out of range and returns null.
            foreach (RoslynPathItem item in _path)
            {
                node = GetChild(node, item);
                if (node == null)
                {
                    break;
                }
            }
            if (node != null)
            {
                if (node.RawKind != _NodeRawKind)
                {
                    node = null;
                }
            }
            return node;
        }

        /// <summary>
        /// Branch must be the node this path already reaches. If Leaf is not found below it, no
        /// steps are added and only the expected kind changes.
        /// </summary>
        public void AppendPathInSubtree(SyntaxNode branch, SyntaxNode Leaf)
        {
            // The branch should have been found by following this path
            RoslynPath internalPath = new RoslynPath();
            internalPath.BuildPathByExploration(branch, Leaf);
            _path.AddRange(internalPath._path);
            _NodeRawKind = Leaf.RawKind;
        }

        public override string ToString()
        {
            string text = "Path: ";
            foreach (RoslynPathItem item in _path)
            {
                text = text + " " + item.ToString();
            }
            return text;
        }

        /// <summary>
        /// Moves the target up count levels. A count larger than the path length makes RemoveRange
        /// throw.
        /// </summary>
        public void RemoveLeaf(int count, int newRawKind)
        {
            _path.RemoveRange(_path.Count - count, count);
            _NodeRawKind = newRawKind;
        }

        public void AddLeafWithIndex(int index, int newRawKind)
        {
            // Index is the path index relative to the nodes new position
            RoslynPathItem item = RoslynPathItem.NewNodeWithIndex(index);
            _path.Add(item);
            _NodeRawKind = newRawKind;
        }

        public bool IsSameAs(RoslynPath p)
        {
            bool result = true;
            if (_path.Count != p._path.Count)
            {
                result = false;
            }
            if (result)
            {
                result = ShorterPathMatches(p);
            }
            return result;
        }

        /// <summary>
        /// True when p is a prefix of this path; for example, [0,2,1] starts with [0,2].
        /// </summary>
        public bool StartsWith(RoslynPath p)
        {
            bool result = true;
            if (_path.Count < p._path.Count)
            {
                result = false;
            }
            if (result)
            {
                result = ShorterPathMatches(p);
            }
            return result;
        }

        public bool ShorterPathMatches(RoslynPath p)
        {
            bool result = true;

            // Zip stops at the shorter list, so only the common prefix is compared and the caller
            // must check lengths.
            var zipped = _path.Zip(p._path, Tuple.Create);
            foreach (var pair in zipped)
            {
                if (pair.Item1.Index != pair.Item2.Index)
                {
                    result = false;
                    break;
                }
            }
            return result;
        }

        public void UpdateNodeKind(SyntaxNode node)
        {
            _NodeRawKind = node.RawKind;
        }

        private void AddToStartOfList(RoslynPathItem i)
        {
            _path.Insert(0, i);
        }

        private void AddStep(SyntaxNode Parent, SyntaxNode Child)
        {
            IEnumerable<SyntaxNode> ChildNodes = Parent.ChildNodes();
            // Counts the siblings before Child by reference. With children A, B, C and Child C,
            // TakeWhile yields A and B, giving index 2. If Child is not among them, the index
            // equals the count and no step is added.
            int PathIndex = ChildNodes.TakeWhile(x => x != Child).Count();
            if (PathIndex < ChildNodes.Count())
            {
                RoslynPathItem item = RoslynPathItem.NewNodeWithIndex(PathIndex);
                AddToStartOfList(item);
            }
        }

        private SyntaxNode GetChild(SyntaxNode Parent, RoslynPathItem item)
        {
            SyntaxNode result = null;
            switch (item.Type)
            {
                case RoslynPathItem.RoslynPathNodeType.NodeIndex:
                    // An index past the end yields null instead of throwing, so NodeFromPath can
                    // tolerate a changed tree.
                    if (item.Index < Parent.ChildNodes().Count())
                    {
                        result = Parent.ChildNodes().ElementAt(item.Index);
                    }
                    break;
            }
            return result;
        }

        /// <summary>
        /// Depth-first search that prepends each child index while unwinding the recursion, so the
        /// steps end up ordered from Branch down to Leaf.
        /// </summary>
        private bool BuildPathByExploration(SyntaxNode Branch, SyntaxNode Leaf)
        {
            bool Found = false;

            // first do quick, crude test for efficiency
            if (Branch == Leaf)
            {
                Found = true;
            }
            else
            {
                // A different node instance with the same kind and the same text also counts as
                // found, so the first such node in depth-first order wins.
                if (Branch.RawKind == Leaf.RawKind && (Branch.ToString() == Leaf.ToString()))
                {
                    Found = true;
                }
                else
                {
                    {
                        int PathIndex = 0;
                        foreach (SyntaxNode child in Branch.ChildNodes())
                        {
                            Found = BuildPathByExploration(child, Leaf);
                            if (Found)
                            {
                                RoslynPathItem newpathitem = RoslynPathItem.NewNodeWithIndex(PathIndex);
                                AddToStartOfList(newpathitem);
                                break;
                            }
                            PathIndex += 1;
                        }
                    }
                }
            }
            return Found;
        }
    }

}
