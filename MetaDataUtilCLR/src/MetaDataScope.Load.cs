using System.Collections.Generic;
using System.Reflection.Metadata;
using System.Reflection.Metadata.Ecma335;
using System.Runtime.InteropServices;

namespace MetaDataUtilCLR
{
    //---------------------------------------------------------------------+

    public partial class MetaDataScope
    {
        //------------------------------------------+

        public unsafe MetaDataScope(string FileName)
        {
            m_FileName = FileName;
            m_XmlnsAttributes = new List<XmlnsAttribute>();
            m_TypeDefs = new TypeDefCollection();
            m_AssemblyRefs = new List<AssemblyRef>();
            m_IsDisposed = false;
            m_pImport = IMetaDataImport.Open(FileName);
            m_pAssemblyImport = (IMetaDataAssemblyImport *)m_pImport;

            // The references come first: a type's external parent is looked up among them.
            InitAssembly();
            InitAssemblyRefs();
            InitTypeDefs();
        } // MetaDataScope

        //------------------------------------------+

        private unsafe void InitAssembly()
        {
            MetadataReader Reader = m_pAssemblyImport->Reader;
            AssemblyDefinition Assembly = Reader.GetAssemblyDefinition();

            m_AssemblyToken = (uint)MetadataTokens.GetToken(EntityHandle.AssemblyDefinition);
            m_Name = Reader.GetString(Assembly.Name);

            // XmlnsDefinitionAttribute(XmlNamespace, ClrNamespace), one per CLR namespace.
            foreach (CustomAttributeHandle hAttribute in Assembly.GetCustomAttributes())
            {
                List<string> Arguments = GetStringArguments(Reader, hAttribute, "XmlnsDefinitionAttribute");
                if (Arguments != null && Arguments.Count >= 2)
                    m_XmlnsAttributes.Add(new XmlnsAttribute(Arguments[0], Arguments[1]));
            } // for
        } // InitAssembly

        //------------------------------------------+

        private unsafe void InitAssemblyRefs()
        {
            MetadataReader Reader = m_pAssemblyImport->Reader;

            foreach (AssemblyReferenceHandle hAssemblyRef in Reader.AssemblyReferences)
            {
                string Name = Reader.GetString(Reader.GetAssemblyReference(hAssemblyRef).Name);
                m_AssemblyRefs.Add(new AssemblyRef(Name, (uint)MetadataTokens.GetToken(hAssemblyRef)));
            } // for
        } // InitAssemblyRefs

        //------------------------------------------+

        private unsafe void InitTypeDefs()
        {
            MetadataReader Reader = m_pImport->Reader;

            foreach (TypeDefinitionHandle hTypeDef in Reader.TypeDefinitions)
            {
                // Row 1 is the <Module> pseudo type, which is no type of the assembly.
                if (MetadataTokens.GetRowNumber(hTypeDef) == 1)
                    continue;

                TypeDefinition Type = Reader.GetTypeDefinition(hTypeDef);
                string Name = Reader.GetString(Type.Name);
                string Namespace = Reader.GetString(Type.Namespace);
                string FullName = (Namespace.Length > 0) ? (Namespace + "." + Name) : Name;
                uint Token = (uint)MetadataTokens.GetToken(hTypeDef);
                uint Extends = Type.BaseType.IsNil ? 0 : (uint)MetadataTokens.GetToken(Type.BaseType);

                // A nested type follows the type that holds it, so that one is in the collection.
                if (!Type.GetDeclaringType().IsNil)
                    FullName = m_TypeDefs.GetByToken((uint)MetadataTokens.GetToken(Type.GetDeclaringType())).FullName + "+" + Name;

                m_TypeDefs.Add(new TypeDef(Name, Namespace, FullName, m_pImport, Token, Extends, this, m_TypeDefs), Token, FullName);
            } // for

            // Parents within this scope are set once every type is in the collection.
            foreach (TypeDefinitionHandle hTypeDef in Reader.TypeDefinitions)
            {
                EntityHandle hBaseType = Reader.GetTypeDefinition(hTypeDef).BaseType;
                if (hBaseType.Kind == HandleKind.TypeDefinition && MetadataTokens.GetRowNumber(hTypeDef) != 1)
                    m_TypeDefs.GetByToken((uint)MetadataTokens.GetToken(hTypeDef)).Parent = m_TypeDefs.GetByToken((uint)MetadataTokens.GetToken(hBaseType));
            } // for
        } // InitTypeDefs

        //------------------------------------------+

        /// <summary>
        /// The string arguments of a custom attribute whose type has the given name, in any
        /// namespace: the constructor's, then the named ones up to the first that is no string.
        /// Null when the attribute is of another type.
        /// </summary>
        internal static List<string> GetStringArguments(MetadataReader Reader, CustomAttributeHandle hAttribute, string AttributeName)
        {
            CustomAttribute Attribute = Reader.GetCustomAttribute(hAttribute);
            StringHandle hTypeName;
            BlobHandle hSignature;

            if (Attribute.Constructor.Kind == HandleKind.MethodDefinition)
            {
                MethodDefinition Constructor = Reader.GetMethodDefinition((MethodDefinitionHandle)Attribute.Constructor);
                hTypeName = Reader.GetTypeDefinition(Constructor.GetDeclaringType()).Name;
                hSignature = Constructor.Signature;
            } // if
            else
            {
                MemberReference Constructor = Reader.GetMemberReference((MemberReferenceHandle)Attribute.Constructor);
                if (Constructor.Parent.Kind != HandleKind.TypeReference)
                    return (null);
                hTypeName = Reader.GetTypeReference((TypeReferenceHandle)Constructor.Parent).Name;
                hSignature = Constructor.Signature;
            } // else

            if (!Reader.StringComparer.Equals(hTypeName, AttributeName))
                return (null);

            BlobReader Signature = Reader.GetBlobReader(hSignature);
            BlobReader Value = Reader.GetBlobReader(Attribute.Value);
            List<string> Arguments = new List<string>();

            Signature.ReadSignatureHeader();
            int FixedCount = Signature.ReadCompressedInteger();
            Value.ReadUInt16(); // prolog 0x0001
            for (int Index = 0; Index < FixedCount; Index++)
                Arguments.Add(Value.ReadSerializedString());

            // Named arguments: field or property, element type, name, value.
            int NamedCount = Value.ReadUInt16();
            for (int Index = 0; Index < NamedCount; Index++)
            {
                Value.ReadByte();
                if (Value.ReadByte() != (byte)CorElementType.ELEMENT_TYPE_STRING)
                    break;
                Value.ReadSerializedString();
                Arguments.Add(Value.ReadSerializedString());
            } // for

            return (Arguments);
        } // GetStringArguments

        //------------------------------------------+

        protected unsafe void InternalDispose([MarshalAs(UnmanagedType.U1)] bool Disposing)
        {
            if (!m_IsDisposed)
            {
                // The types go first: they hold copies of the import pointer released below.
                m_TypeDefs.ClearCollection();
                m_XmlnsAttributes.Clear();
                m_AssemblyRefs.Clear();

                if (m_pImport != null)
                    IMetaDataImport.Release(m_pImport);
                m_pImport = null;
                m_pAssemblyImport = null;

                m_IsDisposed = true;
            } // if
        } // InternalDispose
    } // MetaDataScope
} // MetaDataUtilCLR
