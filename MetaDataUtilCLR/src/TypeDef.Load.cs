/*
 * Reads a type's own data from the metadata reader held by its import pointer: each property's
 * name with its element type and, for class or value types, the type's token; the content property
 * name from ContentPropertyAttribute; and the name and reference of a base type defined in another
 * assembly. Each method gets the type's row again from its token through Definition, so the
 * scope's import must still be open, which it is until the scope is disposed.
 */
using System.Collections.Generic;
using System.Reflection.Metadata;
using System.Reflection.Metadata.Ecma335;

namespace MetaDataUtilCLR
{
    //---------------------------------------------------------------------+

    public partial class TypeDef
    {
        //------------------------------------------+

        private unsafe TypeDefinition Definition
        {
            get
            {
                // The handle is rebuilt from the stored token on every read; the cast holds only
                // because m_Token is always a TypeDef token.
                return (m_pImport->Reader.GetTypeDefinition((TypeDefinitionHandle)MetadataTokens.EntityHandle((int)m_Token)));
            } // get
        } // Definition

        //------------------------------------------+

        private unsafe void InitProperties()
        {
            MetadataReader Reader = m_pImport->Reader;

            foreach (PropertyDefinitionHandle hProperty in Definition.GetProperties())
            {
                PropertyDefinition Property = Reader.GetPropertyDefinition(hProperty);
                BlobReader Signature = Reader.GetBlobReader(Property.Signature);
                uint ReturnType = 0;

                // PROPERTY header, parameter count, then the type, after its custom modifiers.
                Signature.ReadSignatureHeader();
                // The parameter count is skipped: in a property signature the type comes before
                // any indexer parameters, so these are never read.
                Signature.ReadCompressedInteger();
                uint ElementType = (uint)Signature.ReadCompressedInteger();
                // Each custom modifier is followed by a type handle, which is read and dropped;
                // e.g. modreq(IsVolatile) int32 gives 0x1f, a handle, then 0x08, which ends the
                // loop.
                while (ElementType == (uint)CorElementType.ELEMENT_TYPE_CMOD_REQD || ElementType == (uint)CorElementType.ELEMENT_TYPE_CMOD_OPT)
                {
                    Signature.ReadTypeHandle();
                    ElementType = (uint)Signature.ReadCompressedInteger();
                } // while
                // Only class and value types are followed by a type token; for any other type
                // ReturnType stays 0 and ElementType alone describes it, such as 0x0e for string.
                if (ElementType == (uint)CorElementType.ELEMENT_TYPE_CLASS || ElementType == (uint)CorElementType.ELEMENT_TYPE_VALUETYPE)
                    ReturnType = (uint)MetadataTokens.GetToken(Signature.ReadTypeHandle());

                m_PropertyDefs.Add(new PropertyDef(Reader.GetString(Property.Name), m_pImport, (uint)MetadataTokens.GetToken(hProperty), ElementType, ReturnType, m_pTypeDefs));
            } // for
        } // InitProperties

        //------------------------------------------+

        private unsafe void InitCustomAttributes()
        {
            MetadataReader Reader = m_pImport->Reader;

            // ContentPropertyAttribute("Name"), or with the name as a named argument.
            foreach (CustomAttributeHandle hAttribute in Definition.GetCustomAttributes())
            {
                List<string> Arguments = MetaDataScope.GetStringArguments(Reader, hAttribute, "ContentPropertyAttribute");
                // When several such attributes are present, the last one's name is kept.
                if (Arguments != null && Arguments.Count > 0)
                    m_ContentProperty = Arguments[0];
            } // for
        } // InitCustomAttributes

        //------------------------------------------+

        /// <summary>
        /// The full name of the base type and the reference of the assembly that defines it, when
        /// that is another assembly; otherwise both are null.
        /// </summary>
        public unsafe void ExternalParent(out string pClass, out AssemblyRef pAssembly)
        {
            pClass = null;
            pAssembly = null;
            if (m_Extends == 0)
                return;

            MetadataReader Reader = m_pImport->Reader;
            EntityHandle hExtends = MetadataTokens.EntityHandle((int)m_Extends);
            // A base type in this scope is a TypeDefinition whose Parent the scope sets itself;
            // any kind other than a type reference leaves both results null.
            if (hExtends.Kind != HandleKind.TypeReference)
                return;

            TypeReference Extends = Reader.GetTypeReference((TypeReferenceHandle)hExtends);
            // A reference scoped to a module or to an enclosing type reference leaves both null.
            if (Extends.ResolutionScope.Kind != HandleKind.AssemblyReference)
                return;

            m_pAssemblyRefs = m_pMetaDataScope.AssemblyRefs;
            foreach (AssemblyRef pAssemblyRef in m_pAssemblyRefs)
            {
                // When no reference has this token, pAssembly stays null while pClass is still
                // set.
                if (pAssemblyRef.Token == (uint)MetadataTokens.GetToken(Extends.ResolutionScope))
                    pAssembly = pAssemblyRef;
            } // for

            string Namespace = Reader.GetString(Extends.Namespace);
            string Name = Reader.GetString(Extends.Name);
            // Same naming rule as the scope's own types, e.g. "System.Windows" and "Window" give
            // "System.Windows.Window".
            pClass = (Namespace.Length > 0) ? (Namespace + "." + Name) : Name;
        } // ExternalParent
    } // TypeDef
} // MetaDataUtilCLR
