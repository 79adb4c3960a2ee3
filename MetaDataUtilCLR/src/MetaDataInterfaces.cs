using System;
using System.IO;
using System.Reflection.Metadata;
using System.Reflection.PortableExecutable;
using System.Runtime.InteropServices;

namespace MetaDataUtilCLR
{
    //---------------------------------------------------------------------+

    /// <summary>
    /// The element types of cor.h read from property signatures.
    /// </summary>
    public enum CorElementType : uint
    {
        ELEMENT_TYPE_STRING = 0x0e,
        ELEMENT_TYPE_VALUETYPE = 0x11,
        ELEMENT_TYPE_CLASS = 0x12,
        ELEMENT_TYPE_CMOD_REQD = 0x1f,
        ELEMENT_TYPE_CMOD_OPT = 0x20,
        ELEMENT_TYPE_OBJECT = 0x1c,
    } // CorElementType

    //---------------------------------------------------------------------+

    /// <summary>
    /// The import interface of one opened scope. Mono has no native metadata dispenser, so the
    /// pointer leads to a block holding a handle to the managed reader of the assembly file.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct IMetaDataImport
    {
        private IntPtr m_Reader;

        //------------------------------------------+

        internal MetadataReader Reader
        {
            get
            {
                return (((PEReader)GCHandle.FromIntPtr(m_Reader).Target).GetMetadataReader());
            } // get
        } // Reader

        //------------------------------------------+

        internal static unsafe IMetaDataImport * Open(string FileName)
        {
            // Only the metadata is read, at once, so the file is closed again before this returns.
            PEReader pPEReader = new PEReader(File.OpenRead(FileName), PEStreamOptions.PrefetchMetadata);
            try
            {
                pPEReader.GetMetadataReader();
            } // try
            catch
            {
                pPEReader.Dispose();
                throw;
            } // catch

            IMetaDataImport * pImport = (IMetaDataImport *)Marshal.AllocHGlobal(sizeof(IMetaDataImport));
            pImport->m_Reader = GCHandle.ToIntPtr(GCHandle.Alloc(pPEReader));
            return (pImport);
        } // Open

        //------------------------------------------+

        internal static unsafe void Release(IMetaDataImport * pImport)
        {
            GCHandle Handle = GCHandle.FromIntPtr(pImport->m_Reader);
            ((PEReader)Handle.Target).Dispose();
            Handle.Free();
            Marshal.FreeHGlobal((IntPtr)pImport);
        } // Release
    } // IMetaDataImport

    //---------------------------------------------------------------------+

    /// <summary>
    /// The assembly import interface of one opened scope: the same block as its IMetaDataImport,
    /// as both interfaces of a scope lead to one object.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct IMetaDataAssemblyImport
    {
        private IMetaDataImport m_Import;

        //------------------------------------------+

        internal MetadataReader Reader
        {
            get
            {
                return (m_Import.Reader);
            } // get
        } // Reader
    } // IMetaDataAssemblyImport
} // MetaDataUtilCLR
