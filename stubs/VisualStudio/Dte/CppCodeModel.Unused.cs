// Stand-in for Visual Studio: members of the C++ code model interfaces that the code never calls.
using System;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class CppFileCodeModel
    {
        /// <summary>
        /// Each member here throws NotImplementedException, whereas Visual Studio's C++ file code
        /// model finds, adds or removes code elements.
        /// </summary>
        public EnvDTE.CodeElement CodeElementFromPoint(EnvDTE.TextPoint Point, EnvDTE.vsCMElement Scope) => throw new NotImplementedException();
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
    }

    internal partial class CppElement
    {
        /// <summary>
        /// These throw, unlike Visual Studio, where GetStartPoint and GetEndPoint return text
        /// points bounding the element.
        /// </summary>
        public EnvDTE.TextPoint GetStartPoint(EnvDTE.vsCMPart Part = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) => throw new NotImplementedException();
        public EnvDTE.TextPoint GetEndPoint(EnvDTE.vsCMPart Part = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) => throw new NotImplementedException();
        public object ExtenderNames { get => throw new NotImplementedException(); }
        public object get_Extender(string ExtenderName) => throw new NotImplementedException();
        public string ExtenderCATID { get => throw new NotImplementedException(); }
    }

    internal sealed partial class CppFunction
    {
        /// <summary>
        /// Every getter, setter and method throws, where Visual Studio's CodeFunction reads or
        /// changes the function's type, access, parameters and comments.
        /// </summary>
        public object Parent { get => throw new NotImplementedException(); }
        public EnvDTE.vsCMFunction FunctionKind { get => throw new NotImplementedException(); }
        public string get_Prototype(int Flags) => throw new NotImplementedException();
        public EnvDTE.CodeTypeRef Type { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.vsCMAccess Access { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public bool IsOverloaded { get => throw new NotImplementedException(); }
        public bool MustImplement { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.CodeElements Overloads { get => throw new NotImplementedException(); }
        public EnvDTE.CodeElements Parameters { get => throw new NotImplementedException(); }
        public EnvDTE.CodeElements Attributes { get => throw new NotImplementedException(); }
        public string DocComment { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public string Comment { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public bool CanOverride { get => throw new NotImplementedException(); set => throw new NotImplementedException(); }
        public EnvDTE.CodeParameter AddParameter(string Name, object Type, object Position) => throw new NotImplementedException();
        public EnvDTE.CodeAttribute AddAttribute(string Name, string Value, object Position) => throw new NotImplementedException();
        public void RemoveParameter(object Element) => throw new NotImplementedException();
    }
}
