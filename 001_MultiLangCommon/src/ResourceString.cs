namespace MultiLangCommon
{
    using System;

    /// <summary>
    /// A named text inside a resource file. Two instances are equal when the file, name and text
    /// all match.
    /// </summary>
    public class ResourceString
    {
        public ResourceString(ResourceFile resFile, string resName, string txt)
        {
            ResourceFile = resFile;
            ResourceName = resName;
            Text = txt;
        }

        public ResourceFile ResourceFile { get; private set; }
        public string ResourceName { get; private set; }
        public string Text { get; private set; }

        public static bool operator ==(ResourceString lhs, ResourceString rhs)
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

        public static bool operator !=(ResourceString lhs, ResourceString rhs)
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
            => this.Equals(obj as ResourceString);

        /// <summary>
        /// The ResourceFile comparison uses its == operator, so files are compared by name and
        /// namespace, not by reference.
        /// </summary>
        public bool Equals(ResourceString obj)
            => !ReferenceEquals(obj, null)
               && ResourceFile == obj.ResourceFile && (ResourceName == obj.ResourceName) && (Text == obj.Text);

        public override int GetHashCode() => base.GetHashCode();
    }
}
