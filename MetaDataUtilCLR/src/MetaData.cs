namespace MetaDataUtilCLR
{
    //---------------------------------------------------------------------+

    public class MetaData
    {
        //------------------------------------------+

        public MetaDataScope OpenScope(string FileName)
        {
            // Reads the types, properties, xmlns attributes and assembly references of the file.
            return (new MetaDataScope(FileName));
        } // OpenScope
    } // MetaData
} // MetaDataUtilCLR
