/*
 * Holds the name and metadata token of one assembly reference, both fixed at construction with no
 * setters; MetaDataScope keeps these in its AssemblyRefs list.
 */
namespace MetaDataUtilCLR
{
    //---------------------------------------------------------------------+

    public class AssemblyRef
    {
        private string m_Name;
        /// <summary>
        /// Stored exactly as passed in; no check is made that it is a valid token or that it is
        /// nonzero.
        /// </summary>
        private uint m_token;

        //------------------------------------------+

        public string Name
        {
            get
            {
                return (m_Name);
            } // get
        } // Name

        //------------------------------------------+

        public uint Token
        {
            get
            {
                return (m_token);
            } // get
        } // Token

        //------------------------------------------+

        public AssemblyRef(string Name, uint token)
        {
            m_Name = Name;
            m_token = token;
        } // AssemblyRef...
    } // AssemblyRef
} // MetaDataUtilCLR
