/*
 * Exposes the results of reading one metadata file: its name, its xmlns attribute pairs, its type
 * definitions keyed by name, and its assembly references, plus the raw import pointer that TypeDef
 * and PropertyDef also hold. The getters return the scope's own list and collection objects, not
 * copies, so a caller that changes them changes the scope. Every disposal method shown (Dispose,
 * Dispose(bool), DisposeManaged and DisposeUnmanaged) forwards to InternalDispose with a flag that
 * tells whether managed objects are being released.
 */
using System;
using System.Collections.Generic;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace MetaDataUtilCLR
{
    //---------------------------------------------------------------------+

    public partial class MetaDataScope : IDisposable
    {
        private string m_FileName;
        private unsafe IMetaDataImport * m_pImport;
        private unsafe IMetaDataAssemblyImport * m_pAssemblyImport;
        private uint m_AssemblyToken;
        private string m_Name;
        /// <summary>
        /// Readonly fixes the reference only; the list contents can still be changed through the
        /// XmlnsAttributes getter.
        /// </summary>
        private readonly List<XmlnsAttribute> m_XmlnsAttributes;
        /// <summary>
        /// The types are keyed by name here, and the collection also indexes them by token.
        /// </summary>
        private readonly TypeDefCollection m_TypeDefs;
        private readonly List<AssemblyRef> m_AssemblyRefs;
        /// <summary>
        /// Guards disposal so that repeated calls can be told apart from the first.
        /// </summary>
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

        public List<XmlnsAttribute> XmlnsAttributes
        {
            get
            {
                return (m_XmlnsAttributes);
            } // get
        } // XmlnsAttributes

        //------------------------------------------+

        public TypeDefCollection TypeDefs
        {
            get
            {
                return (m_TypeDefs);
            } // get
        } // TypeDefs

        //------------------------------------------+

        public Dictionary<string, TypeDef>.ValueCollection TypeDefValues
        {
            get
            {
                // This is a live view of the dictionary's values, so adding or removing a type
                // while a caller enumerates it makes the enumeration throw
                // InvalidOperationException.
                return (m_TypeDefs.Values);
            } // get
        } // TypeDefValues

        //------------------------------------------+

        public List<AssemblyRef> AssemblyRefs
        {
            get
            {
                return (m_AssemblyRefs);
            } // get
        } // AssemblyRefs

        //------------------------------------------+

        public unsafe IMetaDataImport * Import
        {
            get
            {
                return (m_pImport);
            } // get
        } // Import

        //------------------------------------------+

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool Disposing)
        {
            // Both branches pass the same flag value through, so this behaves exactly like
            // InternalDispose(Disposing).
            if (Disposing)
            {
                InternalDispose(true);
            } // if
            else
            {
                InternalDispose(false);
            } // else
        } // Dispose

        //------------------------------------------+

        public void Dispose()
        {
            Dispose(true);

            // Finalization is suppressed only after Dispose(true) has returned, so if disposal
            // throws, the object stays finalizable.
            GC.SuppressFinalize(this);
        } // Dispose

        //------------------------------------------+

        private void DisposeManaged()
        {
            InternalDispose(true);
        } // DisposeManaged

        //------------------------------------------+

        private void DisposeUnmanaged()
        {
            InternalDispose(false);
        } // DisposeUnmanaged
    } // MetaDataScope
} // MetaDataUtilCLR
