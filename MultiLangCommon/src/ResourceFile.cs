using System;

namespace MultiLangCommon
{
    /// <summary>
    /// Managed Resource File Class
    /// </summary>
    public class ResourceFile
    {
        /// <summary>
        /// Two instances with the same file name and namespace compare equal under == and Equals.
        /// </summary>
        public ResourceFile(string fileName, string nmspace)
        {
            this.Filename = fileName;
            this._NameSpace = nmspace;
        }

        public string Filename
        {
            get; private set;
        }

        public string _NameSpace
        {
            get; private set;
        }

        public static bool operator ==(ResourceFile lhs, ResourceFile rhs)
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

        public static bool operator !=(ResourceFile lhs, ResourceFile rhs)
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
            return this.Equals(obj as ResourceFile);
        }

        public bool Equals(ResourceFile obj)
        {
            // If parameter is null, return false.
            if (Object.ReferenceEquals(obj, null))
            {
                return false;
            }

            // Return true if the fields match:
            return (this.Filename == obj.Filename) && (this._NameSpace == obj._NameSpace);
        }

        public override int GetHashCode()
        {
            return unchecked(((this.Filename == null ? 0 : this.Filename.GetHashCode()) * 397) ^ (this._NameSpace == null ? 0 : this._NameSpace.GetHashCode()));
        }
    }
}
