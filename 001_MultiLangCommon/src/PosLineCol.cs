namespace MultiLangCommon
{
    using System;

    /// <summary>
    /// A position held both as an absolute offset and as line and column. All three fields take
    /// part in equality.
    /// </summary>
    public struct PosLineCol
    {
        public int AbsoluteOffset;
        public int Line;
        public int Column;

        public PosLineCol(int o, int l, int c)
        {
            this.AbsoluteOffset = o;
            this.Line = l;
            this.Column = c;
        }

        /// <summary>
        /// Moves along the same line, so offset and column grow by the same amount. For example,
        /// (100, 5, 10) shifted by 3 gives (103, 5, 13).
        /// </summary>
        public PosLineCol ShiftRight(int Increment)
        {
            return new PosLineCol(this.AbsoluteOffset + Increment, this.Line, this.Column + Increment);
        }

        public static bool operator ==(PosLineCol lhs, PosLineCol rhs)
        {
            if (ReferenceEquals(lhs, rhs))
            {
                return true;
            }

            if (ReferenceEquals(lhs, null))
            {
                return false;
            }


            return lhs.Equals(rhs);
        }

        public static bool operator !=(PosLineCol lhs, PosLineCol rhs)
        {
            if (ReferenceEquals(lhs, rhs))
            {
                return false;
            }

            if (ReferenceEquals(lhs, null))
            {
                return true;
            }


            return !lhs.Equals(rhs);
        }

        public override bool Equals(object obj)
        {
            return obj is PosLineCol && this.Equals((PosLineCol)obj);
        }

        public bool Equals(PosLineCol obj)
        {
            // ReSharper disable once ArrangeRedundantParentheses
            return (AbsoluteOffset == obj.AbsoluteOffset)
                   && (this.Line == obj.Line) && (this.Column == obj.Column);
        }

        /// <summary>
        /// Hashes only the offset. Values that are equal share an offset, so this agrees with
        /// Equals.
        /// </summary>
        public override int GetHashCode()
        {
            return AbsoluteOffset;
        }
    }
}
