namespace MultiLangCommon
{
    using System.Collections.Generic;
    using System.Linq;
    using Microsoft.CodeAnalysis;

    /// <summary>
    /// Finds a syntax node again through the child indexes leading to it from the tree root, stored
    /// root first.
    /// </summary>
    public class RoslynPath
    {
        private List<RoslynPathItem> _path;

        /// <summary>
        /// Walks from the node up to the root, inserting each step at the front. A root node gives
        /// an empty path, which NodeFromPath resolves to the root.
        /// </summary>
        public static RoslynPath PathFromNode(SyntaxNode node)
        {
            var path = new RoslynPath();
            var current = node;
            while (current.Parent != null)
            {
                var child = current;
                current = current.Parent;
                path.AddStep(current, child);
            }

            return path;
        }

        public RoslynPath()
        {
            _path = new List<RoslynPathItem>();
        }

        /// <summary>
        /// Only ChildNodes are counted, so tokens and trivia never shift the indexes.
        /// </summary>
        public SyntaxNode NodeFromPath(SyntaxTree tree)
        {
            var node = tree.GetRoot();
            foreach (var item in _path)
            {
                node = GetChild(node, item);
            }

            return node;
        }

        /// <summary>
        /// Extends this path from branch down to Leaf, so this path should already lead to branch.
        /// If Leaf is not found below branch, nothing is appended.
        /// </summary>
        public void AppendPathInSubtree(SyntaxNode branch, SyntaxNode Leaf)
        {
            var path = new RoslynPath();
            path.BuildPathByExploration(branch, Leaf);
            _path.AddRange(path._path);
        }

        public override string ToString()
        {
            var txt = "Path: ";
            foreach (var step in _path)
            {
                txt += " " + step.ToString();
            }

            return txt;
        }

        private void AddToStartOfList(RoslynPathItem i)
        {
            _path.Insert(0, i);
        }

        /// <summary>
        /// The index counts only the ChildNodes that come before Child. If Child is not among them,
        /// no step is added.
        /// </summary>
        private void AddStep(SyntaxNode Parent, SyntaxNode Child)
        {
            var ch = Parent.ChildNodes();
            var i = ch.TakeWhile(x => x != Child).Count();
            if (i < ch.Count())
            {
                RoslynPathItem item = RoslynPathItem.NewNodeWithIndex(i);
                AddToStartOfList(item);
            }
        }

        /// <summary>
        /// Returns null when the index is past the child count.
        /// </summary>
        private SyntaxNode GetChild(SyntaxNode Parent, RoslynPathItem item)
        {
            SyntaxNode ret = null;
            if (item.Type == RoslynPathItem.RoslynPathNodeType.NodeIndex && item.Index < Parent.ChildNodes().Count())
            {
                ret = Parent.ChildNodes().ElementAt(item.Index);
            }


            return ret;
        }

        //'\' This method requires the Leaf to be a subtree of the branch, because it will descend until
        //'\' it reaches the Leaf node and from that point set up a path from the Leaf back up to the root.
        private bool BuildPathByExploration(SyntaxNode Branch, SyntaxNode Leaf)
        {
            var found = false;
            if (ReferenceEquals(Branch, Leaf))
            {
                found = true;
            }
            else if (Branch.RawKind == Leaf.RawKind && Branch.ToString() == Leaf.ToString())
            {
                // A node of the same kind with the same text also counts as the Leaf, so Leaf may
                // come from another tree. The first such match in depth-first order wins.
                found = true;
            }
            else
            {
                var idx = 0;
                foreach (var child in Branch.ChildNodes())
                {
                    found = BuildPathByExploration(child, Leaf);
                    if (found)
                    {
                        // Steps are prepended while the recursion unwinds, so the list ends up
                        // ordered from Branch downward. A Branch that matches itself adds no step.
                        var item = RoslynPathItem.NewNodeWithIndex(idx);
                        AddToStartOfList(item);
                        break;
                    }

                    idx++;
                }
            }


            return found;
        }
    }

    /// <summary>
    /// One step of a RoslynPath: the position of a node among its parent's ChildNodes.
    /// </summary>
    internal class RoslynPathItem
    {
        internal enum RoslynPathNodeType
        {
            NodeIndex, // these are the only ones we need at the moment
        }

        public RoslynPathNodeType Type { get; private set; }
        public int Index { get; private set; }

        internal static RoslynPathItem NewNodeWithIndex(int index)
        {
            return new RoslynPathItem
            {
                Type = RoslynPathNodeType.NodeIndex,
                Index = index,
            };
        }


        public override string ToString()
        {
            return $"Index {Index}";
        }
    }
}
