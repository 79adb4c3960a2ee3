/*
 * Pairs an XML namespace string with a CLR namespace string. Both are fixed by the constructor and
 * exposed read-only, and MetaDataScope keeps a list of these pairs.
 */
namespace MetaDataUtilCLR
{
    //---------------------------------------------------------------------+

    public class XmlnsAttribute
    {
        private string m_XmlNamespace;
        private string m_ClrNamespace;

        //------------------------------------------+

        public string XmlNamespace
        {
            get
            {
                return (m_XmlNamespace);
            } // get
        } // XmlNamespace

        //------------------------------------------+

        public string ClrNamespace
        {
            get
            {
                return (m_ClrNamespace);
            } // get
        } // ClrNamespace

        //------------------------------------------+

        public XmlnsAttribute(string XmlNamesp, string ClrNamesp)
        {
            // The values are stored as given, with no null or format checks.
            m_XmlNamespace = XmlNamesp;
            m_ClrNamespace = ClrNamesp;
        } // XmlnsAttribute
    } // XmlnsAttribute
} // MetaDataUtilCLR
