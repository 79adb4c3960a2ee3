using System;
using System.Collections.Generic;

namespace MultiLangCommon
{
    /// <summary>
    /// Managed .Net Framework Resource Case record
    /// </summary>
    public class ResourceString
    {
        /// <summary>
        /// Constructor of resource
        /// </summary>
        /// <param name="resFile"></param>
        /// <param name="resName"></param>
        /// <param name="txt"></param>
        public ResourceString(ResourceFile resFile, string resName, string txt)
        {
            this.ResourceFile = resFile;
            this.ResourceName = resName;
            this.Text = txt;
            this.Translations = new Dictionary<string, string>();
        }

        /// <summary>
        /// The .resx file which this resource is in
        /// </summary>
        public ResourceFile ResourceFile
        {
            get; private set;
        }

        /// <summary>
        /// Resource Name
        /// </summary>
        public string ResourceName
        {
            get; private set;
        }

        /// <summary>
        /// Default English text
        /// </summary>
        public string Text
        {
            get; private set;
        }

        /// <summary>
        /// Other translations indexed by the IETF Tag, or just Spanish Spain assuming no regional languages defined
        /// </summary>
        public Dictionary<string, string> Translations
        {
            get; private set;
        }

        public static bool operator ==(ResourceString lhs, ResourceString rhs)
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

        public static bool operator !=(ResourceString lhs, ResourceString rhs)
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
            return this.Equals(obj as ResourceString);
        }

        public bool Equals(ResourceString obj)
        {
            // If parameter is null, return false.
            if (Object.ReferenceEquals(obj, null))
            {
                return false;
            }

            // Return true if the fields match:
            return (this.ResourceFile == obj.ResourceFile) && (this.ResourceName == obj.ResourceName) && (this.Text == obj.Text);
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
