namespace MultiLangCommon
{
    using System;

    /// <summary>
    /// Identifies a resource file by file name and namespace. Two instances with the same values
    /// are equal under == and Equals.
    /// </summary>
    public class ResourceFile
    {
        public ResourceFile(string fileName, string nmspace)
        {
            Filename = fileName;
            _NameSpace = nmspace;
        }

        public string Filename { get; private set; }
        public string _NameSpace { get; private set; }

        /// <summary>
        /// A null lhs with a non-null rhs gives false. The reverse case reaches Equals, which
        /// returns false for null.
        /// </summary>
        public static bool operator ==(ResourceFile lhs, ResourceFile rhs)
        {
            if (ReferenceEquals(lhs, rhs))
            {
                return true;
            }

            if (lhs is null)
            {
                return false;
            }


            return lhs.Equals(rhs);
        }

        public static bool operator !=(ResourceFile lhs, ResourceFile rhs)
        {
            if (ReferenceEquals(lhs, rhs))
            {
                return false;
            }

            if (lhs is null)
            {
                return true;
            }


            return !lhs.Equals(rhs);
        }

        public override bool Equals(object obj)
            => this.Equals(obj as ResourceFile);

        public bool Equals(ResourceFile obj)
            => !ReferenceEquals(obj, null) && Filename == obj.Filename
            && _NameSpace == obj._NameSpace;

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
