namespace MetaDataUtilCLR
{
    //---------------------------------------------------------------------+

    public class MetaData
    {
    } // MetaData
} // MetaDataUtilCLR
