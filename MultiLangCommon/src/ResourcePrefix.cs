namespace MultiLangCommon
{
    public class ResourcePrefix
    {
        /// <summary>
        /// Namespace.classname where the .resx is located, relative to the application path
        /// </summary>
        public string NamespaceAndClass
        {
            get; set;
        }

        /// <summary>
        /// Namespace.classname, minus the application name 
        /// </summary>
        public string RelativeNamespaceAndClass
        {
            get; set; 
        }

        /// <summary>
        /// Using statement, using namespace
        /// </summary>
        public string UsingPart
        {
            get; set;
        }

        /// <summary>
        /// ResourcesClassName
        /// </summary>
        public string PrefixPart
        {
            get; set;
        }

        /// <summary>
        /// Provide text to POST active "using statement", if UseFullyQualifiedName = True, there's no need for using, statement, return empty string instead
        /// </summary>
        /// <param name="UseFullyQualifiedName"></param>
        /// <returns></returns>
        public string ActiveUsingPart(bool UseFullyQualifiedName)
        {
            if (UseFullyQualifiedName)
            {
                return string.Empty;
            }
            else
            {
                return UsingPart;
            }
        }

        /// <summary>
        /// Provide the prefix text to use based on UseFullyQualifiedName
        /// </summary>
        /// <param name="UseFullyQualifiedName"></param>
        /// <returns></returns>
        public string ActivePrefixPart(bool UseFullyQualifiedName)
        {
            if (UseFullyQualifiedName)
            {
                return RelativeNamespaceAndClass;
            }
            else
            {
                return PrefixPart;
            }
        }

        /// <summary>
        /// Provide the full resource ID with prefix and resource name
        /// </summary>
        /// <param name="ResourceName"></param>
        /// <param name="UseLongPrefix"></param>
        /// <returns></returns>
        public string NameWithPrefix(string ResourceName, bool UseLongPrefix)
        {
            string s = ResourceName;

            if (string.IsNullOrEmpty(NamespaceAndClass))
            {
                s = ResourceName;
            }
            else
            {
                if (UseLongPrefix)
                {
                    s = NamespaceAndClass + "." + ResourceName;
                }
                else
                {
                    // The short form uses PrefixPart even if it is empty, which would give a name
                    // with a leading dot.
                    s = PrefixPart + "." + ResourceName;
                }
            }

            return s;
        }
    }
}
