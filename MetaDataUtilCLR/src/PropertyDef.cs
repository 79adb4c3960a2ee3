/*
 * Describes one property by its name, its return element type code and its return type token,
 * along with the import pointer used to look that type up. IsString and IsObject compare only the
 * element type code. IsInlineCollection turns the token into a handle and reads the type's simple
 * name through the pointer's MetadataReader. Every disposal path only sets the disposed flag the
 * first time it runs. No field is cleared, so the getters still answer after disposal.
 */
using System;
using System.Reflection.Metadata;
using System.Reflection.Metadata.Ecma335;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace MetaDataUtilCLR
{
    //---------------------------------------------------------------------+

    public class PropertyDef : IDisposable
    {
        /// <summary>
        /// The name, the element type and the return type, read through the import pointer, are
        /// the values the members read; the token and the collection are held but not used.
        /// </summary>
        private string m_Name;
        private uint m_Token;
        private TypeDefCollection m_pTypeDefs;
        private unsafe IMetaDataImport * m_pImport;
        /// <summary>
        /// This is an ECMA-335 element type code such as ELEMENT_TYPE_STRING, and it is compared
        /// directly against CorElementType values.
        /// </summary>
        private uint m_ReturnElementType;
        /// <summary>
        /// Holds a metadata token for the return type; zero means none was given, and
        /// IsInlineCollection then returns false.
        /// </summary>
        private uint m_ReturnType;
        private bool m_IsDisposed;

        //------------------------------------------+

        public string Name
        {
            get
            {
                return (m_Name);
            } // get
        } // Name

        //------------------------------------------+

        public bool IsString
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                // For example, a string property gives true here and false from IsObject, while an
                // int32 property gives false from both.
                return (m_ReturnElementType == (uint)CorElementType.ELEMENT_TYPE_STRING);
            } // get
        } // IsString

        //------------------------------------------+

        public bool IsObject
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return (m_ReturnElementType == (uint)CorElementType.ELEMENT_TYPE_OBJECT);
            } // get
        } // IsObject

        //------------------------------------------+

        public unsafe bool IsInlineCollection
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                // The return type is matched by its name alone, so WPF's and Windows Store's
                // InlineCollection both count.
                if (m_ReturnType == 0)
                    return (false);

                // The reader comes from the import pointer, so the pointer must still point to a
                // live import for this getter to work.
                MetadataReader Reader = m_pImport->Reader;
                // The top byte of the token picks the table: 0x02000003 becomes TypeDefinition row
                // 3, and 0x01000005 becomes TypeReference row 5.
                EntityHandle hType = MetadataTokens.EntityHandle((int)m_ReturnType);
                // StringComparer compares against the name in the string heap directly, so no
                // string is allocated for the name.
                if (hType.Kind == HandleKind.TypeDefinition)
                    return (Reader.StringComparer.Equals(Reader.GetTypeDefinition((TypeDefinitionHandle)hType).Name, "InlineCollection"));
                if (hType.Kind == HandleKind.TypeReference)
                    return (Reader.StringComparer.Equals(Reader.GetTypeReference((TypeReferenceHandle)hType).Name, "InlineCollection"));

                // Any other handle kind, such as a TypeSpecification for a generic instance, is
                // not matched and gives false.
                return (false);
            } // get
        } // IsInlineCollection

        //------------------------------------------+

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool Disposing)
        {
            // Both branches do the same thing: they set the flag the first time and do nothing on
            // later calls.
            if (Disposing)
            {
                if (!m_IsDisposed)
                {
                    m_IsDisposed = true;
                } // if
            } // if
            else
            {
                if (!m_IsDisposed)
                {
                    m_IsDisposed = true;
                } // if
            } // else
        } // Dispose

        //------------------------------------------+

        public void Dispose()
        {
            // Because Dispose(bool) is virtual, a subclass override runs before finalization is
            // suppressed.
            Dispose(true);

            GC.SuppressFinalize(this);
        } // Dispose

        //------------------------------------------+

        private void DisposeManaged()
        {
            if (!m_IsDisposed)
            {
                m_IsDisposed = true;
            } // if
        } // DisposeManaged

        //------------------------------------------+

        private void DisposeUnmanaged()
        {
            if (!m_IsDisposed)
            {
                m_IsDisposed = true;
            } // if
        } // DisposeUnmanaged

        //------------------------------------------+

        protected void InternalDispose([MarshalAs(UnmanagedType.U1)] bool Disposing)
        {
            // This is a separate path from Dispose, and it ignores the Disposing argument.
            if (!m_IsDisposed)
            {
                m_IsDisposed = true;
            } // if
        } // InternalDispose

        //------------------------------------------+

        public unsafe PropertyDef(string Name, IMetaDataImport * pImport, uint token, uint ReturnElementType, uint ReturnType, TypeDefCollection pTypeDefs)
        {
            // The token argument is not stored, so m_Token keeps its default value of zero.
            m_Name = Name;
            m_pImport = pImport;
            m_ReturnElementType = ReturnElementType;
            m_ReturnType = ReturnType;
            m_pTypeDefs = pTypeDefs;
            m_IsDisposed = false;
        } // PropertyDef...
    } // PropertyDef
} // MetaDataUtilCLR
