using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace MetaDataUtilCLR
{
    //---------------------------------------------------------------------+

    public class PropertyDef : IDisposable
    {
        /// <summary>
        /// The name and the element type are the only values any member reads; the token, return
        /// type, collection and import pointer are held but not used by the shown members.
        /// </summary>
        private string m_Name;
        private uint m_Token;
        private TypeDefCollection m_pTypeDefs;
        private unsafe IMetaDataImport * m_pImport;
        private uint m_ReturnElementType;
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
            // U1 makes the bool cross to native callers as a single byte rather than a four-byte
            // BOOL.
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                // Compares only the element type, so a property typed as a class that derives from
                // string or object does not match; 0 or any other code gives false.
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

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool Disposing)
        {
            // Both branches only set the flag; nothing is released here, so calling this twice, or
            // from either path, has no further effect.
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
            Dispose(true);

            // There is no finalizer in the shown class, so this call only matters if a derived
            // type adds one.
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
            if (!m_IsDisposed)
            {
                m_IsDisposed = true;
            } // if
        } // InternalDispose

        //------------------------------------------+

        public unsafe PropertyDef(string Name, IMetaDataImport * pImport, uint token, uint ReturnElementType, uint ReturnType, TypeDefCollection pTypeDefs)
        {
            // The import pointer is stored as given and never released by this class, so it must
            // outlive the instance.
            m_Name = Name;
            m_pImport = pImport;
            m_ReturnElementType = ReturnElementType;
            m_ReturnType = ReturnType;
            m_pTypeDefs = pTypeDefs;
            m_IsDisposed = false;
        } // PropertyDef...
    } // PropertyDef
} // MetaDataUtilCLR
