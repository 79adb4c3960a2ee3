/*
 * Represents one type definition read through the import pointer: its names, its token, its
 * extends token, its content property and its list of PropertyDef objects, with references back to
 * the owning scope and the shared TypeDefCollection. The constructor stores every argument before
 * calling InitProperties and then InitCustomAttributes, and it leaves Parent null so it can be
 * assigned later. GetProperty searches the property list one entry at a time. Disposal by any path
 * runs InternalDispose once, which disposes the properties and drops every reference the type
 * holds.
 */
using System;
using System.Collections.Generic;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace MetaDataUtilCLR
{
    //---------------------------------------------------------------------+

    public partial class TypeDef : IDisposable
    {
        private string m_FullName;
        private string m_Name;
        private string m_Namespace;
        private string m_ContentProperty;
        private uint m_Token;
        /// <summary>
        /// This is kept as a raw token rather than a TypeDef, so any link to a parent type is made
        /// separately through the Parent setter.
        /// </summary>
        private uint m_Extends;
        private MetaDataScope m_pMetaDataScope;
        private TypeDefCollection m_pTypeDefs;
        private List<AssemblyRef> m_pAssemblyRefs;
        /// <summary>
        /// The list is created by the field initializer, which runs before the constructor body, so
        /// it already exists when InitProperties runs.
        /// </summary>
        private readonly List<PropertyDef> m_PropertyDefs = new List<PropertyDef>();
        private unsafe IMetaDataImport * m_pImport;
        private TypeDef m_Parent;
        private bool m_IsDisposed;

        //------------------------------------------+

        public string FullName
        {
            get
            {
                return (m_FullName);
            } // get
        } // FullName

        //------------------------------------------+

        public string Name
        {
            get
            {
                return (m_Name);
            } // get
        } // Name

        //------------------------------------------+

        public string Namespace
        {
            get
            {
                return (m_Namespace);
            } // get
        } // Namespace

        //------------------------------------------+

        public string ContentProperty
        {
            get
            {
                return (m_ContentProperty);
            } // get
        } // ContentProperty

        //------------------------------------------+

        public List<PropertyDef> PropertyDefs
        {
            get
            {
                return (m_PropertyDefs);
            } // get
        } // PropertyDefs

        //------------------------------------------+

        private uint Token
        {
            get
            {
                return (m_Token);
            } // get
        } // Token

        //------------------------------------------+

        public TypeDef Parent
        {
            // The parent is set after construction, once the type it extends may have been added
            // to the collection.
            get
            {
                return (m_Parent);
            } // get
            set
            {
                m_Parent = value;
            } // set
        } // Parent

        //------------------------------------------+

        public unsafe TypeDef(string Name, string Namespace, string FullName, IMetaDataImport * pImport, uint token, uint extends, MetaDataScope pMetaDataScope, TypeDefCollection pTypeDefs)
        {
            // Parent starts out null; until something assigns it, callers that walk up the parent
            // chain stop at this type.
            m_Parent = null;
            m_IsDisposed = false;
            m_Name = Name;
            m_Namespace = Namespace;
            m_FullName = FullName;
            m_pImport = pImport;
            m_Token = token;
            m_Extends = extends;
            m_pMetaDataScope = pMetaDataScope;
            m_pTypeDefs = pTypeDefs;
            // These calls must come after the assignments above, because they run with whatever
            // pointer, token, scope and collection have been stored by then.
            InitProperties();
            InitCustomAttributes();
        } // TypeDef

        //------------------------------------------+

        public PropertyDef GetProperty(string PropertyName)
        {
            // The default of null is what a caller gets when no property has the requested name,
            // including when the list is empty.
            PropertyDef pFind = null;

            foreach (PropertyDef pProperty in m_PropertyDefs)
            {
                // The match uses ordinal string equality, so it is case-sensitive, and with
                // duplicate names the first entry in list order wins.
                if (pProperty.Name == PropertyName)
                {
                    pFind = pProperty;
                    break;
                } // if
            } // for

            return (pFind);
        } // GetProperty

        //------------------------------------------+

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool Disposing)
        {
            // Both branches forward the same flag value, so this is equivalent to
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

            // Finalization is suppressed only after Dispose(true) returns, so if disposal throws,
            // the object stays finalizable.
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

        //------------------------------------------+

        protected unsafe void InternalDispose([MarshalAs(UnmanagedType.U1)] bool Disposing)
        {
            if (!m_IsDisposed)
            {                
                // The loop walks from the end, so each RemoveAt takes the last element, nothing
                // has to shift, and the lower indices stay valid. For example, with three
                // properties it removes and disposes index 2, then 1, then 0.
                for (int Index = m_PropertyDefs.Count - 1; Index >= 0; Index--)
                {
                    PropertyDef pPropertyDef = m_PropertyDefs[Index];
                    // Each entry is removed before it is disposed, so if Dispose throws, the entry
                    // is already gone from the list.
                    m_PropertyDefs.RemoveAt(Index);
                    // A null entry is still removed but is skipped for disposal.
                    if (pPropertyDef != null)
                        pPropertyDef.Dispose();
                } // for

                // Clearing these references cuts the links to the scope, the collection and the
                // parent, so after this the getters return null and GetProperty returns null.
                m_FullName = null;
                m_Name = null;
                m_Namespace = null;
                m_ContentProperty = null;
                m_pMetaDataScope = null;
                m_pTypeDefs = null;
                m_pAssemblyRefs = null;
                m_pImport = null;
                m_Parent = null;

                // The flag is set last, so if a property's Dispose throws, a later call goes
                // through the loop again and continues with the entries that remain.
                m_IsDisposed = true;
            } // if
        } // InternalDispose
    } // TypeDef
} // MetaDataUtilCLR
