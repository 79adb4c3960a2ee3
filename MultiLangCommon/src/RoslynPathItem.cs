/*
 * Holds one step of a RoslynPath: a type tag and the zero-based position of a child among its
 * parent's child nodes. NodeIndex is the tag's only value. Both properties have private setters,
 * so values are set through NewNodeWithIndex.
 */
using System;

namespace MultiLangCommon
{
    internal class RoslynPathItem
    {
        public enum RoslynPathNodeType
        {
            NodeIndex
        }

        public RoslynPathNodeType Type { get; private set; }
        public int Index { get; private set; }

        internal static RoslynPathItem NewNodeWithIndex(int index)
        {
            return new RoslynPathItem()
            {
                Type = RoslynPathNodeType.NodeIndex,
                Index = index
            };
        }

        /// <summary>
        /// RoslynPath.ToString joins these texts.
        /// </summary>
        public override string ToString()
        {
            return string.Format(
                "Index {0}", Index);

        }
    }

}
