using System;
using System.Linq;

namespace MultiLangCommon
{
    /// <summary>
    /// Position in a text file which is Absolute Offset, Line and Column based
    /// </summary>
    public struct PosLineCol
    {
        /// <summary>
        /// Absolute Offset, the number of characters from very beginning of the file
        /// </summary>
        public int AbsoluteOffset;

        /// <summary>
        /// Row, starts at 0 for the first line
        /// </summary>
        public int Line;

        /// <summary>
        /// Colum, starts at 0 for the first character
        /// </summary>
        public int Column;

        /// <summary>
        /// Constructor of this object
        /// </summary>
        /// <param name="o"></param>
        /// <param name="l"></param>
        /// <param name="c"></param>
        public PosLineCol(int o, int l, int c)
        {
            AbsoluteOffset = o;
            Line = l;
            Column = c;
        }

        /// <summary>
        /// Shift right x characters
        /// </summary>
        /// <param name="Increment"></param>
        /// <returns></returns>
        public PosLineCol ShiftRight(int Increment)
        {
            // Only valid while the move stays on one line. The line number is kept, and the offset
            // and column grow by the same amount.
            return new PosLineCol(AbsoluteOffset + Increment, Line, Column + Increment);
        }

        /// <summary>
        /// Two positions are equal when offset, line and column all match.
        /// </summary>
        public static bool operator ==(PosLineCol lhs, PosLineCol rhs)
        {
            // If both are null, or both are same instance, return true.
            if (System.Object.ReferenceEquals(lhs, rhs))
            {
                return true;
            }

            // If one is null, but not both, return false.
            if (((object)lhs) == null)
            {
                return false;
            }

            // Return true if the fields match:
            return lhs.Equals(rhs);
        }

        public static bool operator !=(PosLineCol lhs, PosLineCol rhs)
        {
            // If both are null, or both are same instance, return true.
            if (System.Object.ReferenceEquals(lhs, rhs))
            {
                return false;
            }

            // If one is null, but not both, return false.
            if (((object)lhs) == null)
            {
                return true;
            }

            // Return true if the fields match:
            return !lhs.Equals(rhs);
        }

        public override bool Equals(Object obj)
        {
            return (obj is PosLineCol) && Equals((PosLineCol)obj);
        }

        public bool Equals(PosLineCol obj)
        {
            return (AbsoluteOffset == obj.AbsoluteOffset) && (Line == obj.Line) && (Column == obj.Column);
        }

        /// <summary>
        /// Only the offset is hashed, so positions that are equal always share a hash code.
        /// </summary>
        public override int GetHashCode()
        {
            return this.AbsoluteOffset;
        }
    }
}
