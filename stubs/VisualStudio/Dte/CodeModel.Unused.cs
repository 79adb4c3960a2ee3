// Stand-in for Visual Studio: members of the interfaces that the code never calls.
using System;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class FileCodeModelImpl
    {
        /// <summary>
        /// Every member in this file throws NotImplementedException. Visual Studio's file code
        /// model instead inserts namespaces, types, functions, variables, attributes and imports
        /// into the file's source, removes elements, and reports parse status.
        /// </summary>
        public EnvDTE.CodeNamespace AddNamespace(string Name, object Position) => throw new NotImplementedException();
        public EnvDTE.CodeClass AddClass(string Name, object Position, object Bases, object ImplementedInterfaces, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeInterface AddInterface(string Name, object Position, object Bases, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeFunction AddFunction(string Name, EnvDTE.vsCMFunction Kind, object Type, object Position, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeVariable AddVariable(string Name, object Type, object Position, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeAttribute AddAttribute(string Name, string Value, object Position) => throw new NotImplementedException();
        public EnvDTE.CodeStruct AddStruct(string Name, object Position, object Bases, object ImplementedInterfaces, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeEnum AddEnum(string Name, object Position, object Bases, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeDelegate AddDelegate(string Name, object Type, object Position, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public void Remove(object Element) => throw new NotImplementedException();
        public EnvDTE80.vsCMParseStatus ParseStatus { get => throw new NotImplementedException(); }
        public bool IsBatchOpen { get => throw new NotImplementedException(); }
        public void Synchronize() => throw new NotImplementedException();
        public EnvDTE80.CodeImport AddImport(string Name, object Position, string Alias) => throw new NotImplementedException();
        public void BeginBatch() => throw new NotImplementedException();
        public void EndBatch() => throw new NotImplementedException();
        public EnvDTE.CodeElement ElementFromID(string ID) => throw new NotImplementedException();
    }

    internal sealed partial class ProjectCodeModel
    {
        /// <summary>
        /// Visual Studio's project code model reports IsCaseSensitive (true for C#, false for VB),
        /// finds types by full name and adds code to a named file; here each of these throws.
        /// </summary>
        public bool IsCaseSensitive { get => throw new NotImplementedException(); }
        public EnvDTE.CodeType CodeTypeFromFullName(string Name) => throw new NotImplementedException();
        public EnvDTE.CodeNamespace AddNamespace(string Name, object Location, object Position) => throw new NotImplementedException();
        public EnvDTE.CodeClass AddClass(string Name, object Location, object Position, object Bases, object ImplementedInterfaces, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeInterface AddInterface(string Name, object Location, object Position, object Bases, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeFunction AddFunction(string Name, object Location, EnvDTE.vsCMFunction Kind, object Type, object Position, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeVariable AddVariable(string Name, object Location, object Type, object Position, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeStruct AddStruct(string Name, object Location, object Position, object Bases, object ImplementedInterfaces, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeEnum AddEnum(string Name, object Location, object Position, object Bases, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeDelegate AddDelegate(string Name, object Location, object Type, object Position, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeAttribute AddAttribute(string Name, object Location, string Value, object Position) => throw new NotImplementedException();
        public void Remove(object Element) => throw new NotImplementedException();
        public bool IsValidID(string Name) => throw new NotImplementedException();
        public EnvDTE.CodeTypeRef CreateCodeTypeRef(object Type) => throw new NotImplementedException();
    }

    internal sealed partial class CodeElementsImpl
    {
        /// <summary>
        /// Visual Studio's collection returns its DTE and parent object and can make a unique name;
        /// this stub throws instead.
        /// </summary>
        public EnvDTE.DTE DTE { get => throw new NotImplementedException(); }
        public object Parent { get => throw new NotImplementedException(); }
        public void Reserved1(object Element) => throw new NotImplementedException();
        public bool CreateUniqueID(string Prefix, ref string NewName) => throw new NotImplementedException();
    }

    internal abstract partial class CodeElementImpl
    {
        /// <summary>
        /// Visual Studio returns the named extender object and its category here; this stub throws.
        /// </summary>
        public object get_Extender(string ExtenderName) => throw new NotImplementedException();
        public string ExtenderCATID { get => throw new NotImplementedException(); }
    }

    internal sealed partial class CodeNamespaceImpl
    {
        /// <summary>
        /// A namespace's doc comment and comment can be read and set in Visual Studio, and members
        /// can be added or removed in the source; here each of these throws.
        /// </summary>
        public string DocComment { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public string Comment { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.CodeNamespace AddNamespace(string Name, object Position) => throw new NotImplementedException();
        public EnvDTE.CodeClass AddClass(string Name, object Position, object Bases, object ImplementedInterfaces, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeInterface AddInterface(string Name, object Position, object Bases, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeStruct AddStruct(string Name, object Position, object Bases, object ImplementedInterfaces, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeEnum AddEnum(string Name, object Position, object Bases, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeDelegate AddDelegate(string Name, object Type, object Position, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public void Remove(object Element) => throw new NotImplementedException();
    }

    internal sealed partial class CodeClassImpl
    {
        /// <summary>
        /// Visual Studio reads and sets a class's access, comments, abstract flag and kind, and
        /// lists derived types and implemented interfaces. It also adds and removes bases and
        /// members in the source; here each of these throws.
        /// </summary>
        public EnvDTE.vsCMAccess Access { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public string DocComment { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public string Comment { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.CodeElements DerivedTypes { get => throw new NotImplementedException(); }
        public EnvDTE.CodeElements ImplementedInterfaces { get => throw new NotImplementedException(); }
        public bool IsAbstract { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.CodeElement AddBase(object Base, object Position) => throw new NotImplementedException();
        public EnvDTE.CodeAttribute AddAttribute(string Name, string Value, object Position) => throw new NotImplementedException();
        public void RemoveBase(object Element) => throw new NotImplementedException();
        public void RemoveMember(object Element) => throw new NotImplementedException();
        public EnvDTE.CodeInterface AddImplementedInterface(object Base, object Position) => throw new NotImplementedException();
        public EnvDTE.CodeFunction AddFunction(string Name, EnvDTE.vsCMFunction Kind, object Type, object Position, EnvDTE.vsCMAccess Access, object Location) => throw new NotImplementedException();
        public EnvDTE.CodeVariable AddVariable(string Name, object Type, object Position, EnvDTE.vsCMAccess Access, object Location) => throw new NotImplementedException();
        public EnvDTE.CodeProperty AddProperty(string GetterName, string PutterName, object Type, object Position, EnvDTE.vsCMAccess Access, object Location) => throw new NotImplementedException();
        public EnvDTE.CodeClass AddClass(string Name, object Position, object Bases, object ImplementedInterfaces, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeStruct AddStruct(string Name, object Position, object Bases, object ImplementedInterfaces, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeEnum AddEnum(string Name, object Position, object Bases, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public EnvDTE.CodeDelegate AddDelegate(string Name, object Type, object Position, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
        public void RemoveInterface(object Element) => throw new NotImplementedException();
        public EnvDTE80.vsCMClassKind ClassKind { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.CodeElements PartialClasses { get => throw new NotImplementedException(); }
        public EnvDTE80.vsCMDataTypeKind DataTypeKind { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE80.vsCMInheritanceKind InheritanceKind { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public bool IsGeneric { get => throw new NotImplementedException(); }
        public bool IsShared { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE80.CodeEvent AddEvent(string Name, string FullDelegateName, bool CreatePropertyStyleEvent, object Location, EnvDTE.vsCMAccess Access) => throw new NotImplementedException();
    }

    internal sealed partial class CodeFunctionImpl
    {
        /// <summary>
        /// A function's kind, return type, access, overloads, attributes and comments are readable
        /// in Visual Studio, which can also add or remove parameters; this stub throws.
        /// </summary>
        public EnvDTE.vsCMFunction FunctionKind { get => throw new NotImplementedException(); }
        public string get_Prototype(int Flags) => throw new NotImplementedException();
        public EnvDTE.CodeTypeRef Type { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.vsCMAccess Access { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public bool IsOverloaded { get => throw new NotImplementedException(); }
        public bool MustImplement { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.CodeElements Overloads { get => throw new NotImplementedException(); }
        public EnvDTE.CodeElements Attributes { get => throw new NotImplementedException(); }
        public string DocComment { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public string Comment { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public bool CanOverride { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.CodeParameter AddParameter(string Name, object Type, object Position) => throw new NotImplementedException();
        public EnvDTE.CodeAttribute AddAttribute(string Name, string Value, object Position) => throw new NotImplementedException();
        public void RemoveParameter(object Element) => throw new NotImplementedException();
    }

    internal sealed partial class CodeVariableImpl
    {
        /// <summary>
        /// Visual Studio reads and sets a variable's initializer, access, constant and static flags
        /// and comments; here each throws.
        /// </summary>
        public object InitExpression { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public string get_Prototype(int Flags) => throw new NotImplementedException();
        public EnvDTE.vsCMAccess Access { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public bool IsConstant { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.CodeElements Attributes { get => throw new NotImplementedException(); }
        public string DocComment { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public string Comment { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public bool IsShared { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.CodeAttribute AddAttribute(string Name, string Value, object Position) => throw new NotImplementedException();
    }

    internal sealed partial class CodeParameterImpl
    {
        /// <summary>
        /// Visual Studio lists a parameter's attributes and its doc comment; this stub throws.
        /// </summary>
        public EnvDTE.CodeElements Attributes { get => throw new NotImplementedException(); }
        public string DocComment { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.CodeAttribute AddAttribute(string Name, string Value, object Position) => throw new NotImplementedException();
    }

    internal sealed partial class CodeAttributeImpl
    {
        /// <summary>
        /// Visual Studio deletes the attribute from the source here; this stub throws.
        /// </summary>
        public void Delete() => throw new NotImplementedException();
    }

    internal sealed partial class CodeAttributeArgumentImpl
    {
        public void Delete() => throw new NotImplementedException();
    }

    internal sealed partial class CodeImportImpl
    {

    }

    internal sealed partial class CodeTypeRefImpl
    {
        /// <summary>
        /// Visual Studio describes the referenced type here: its kind, its code type, and for
        /// arrays the element type and rank. This stub throws.
        /// </summary>
        public EnvDTE.DTE DTE { get => throw new NotImplementedException(); }
        public object Parent { get => throw new NotImplementedException(); }
        public EnvDTE.vsCMTypeRef TypeKind { get => throw new NotImplementedException(); }
        public EnvDTE.CodeType CodeType { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.CodeTypeRef ElementType { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public int Rank { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.CodeTypeRef CreateArrayType(int Rank) => throw new NotImplementedException();
    }
}
