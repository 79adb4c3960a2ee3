/*
 * Checks MetaDataUtilCLR's MetaDataScope against this test assembly's own file, whose sample types
 * below serve as the input. It covers the scope's name, type definitions keyed by full name with
 * their content property, XmlnsDefinition attributes, assembly references, property return-type
 * flags, and in-scope versus external parents. Each test opens a fresh scope through Open and
 * disposes it with using, and a file without metadata must make OpenScope throw.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Markup;
using MetaDataUtilCLR;
using Xunit;

[assembly: XmlnsDefinition("urn:multilang-tests", "MultiLang.Tests.MetaDataUtilCLR")]

namespace MultiLang.Tests.MetaDataUtilCLR
{
    // The scope reads this test assembly's own file: these types are its input.
    [ContentProperty("Caption")]
    public class SampleControl : Attribute
    {
        public string Caption { get; set; }
        public object Tag { get; set; }
        /// <summary>
        /// An int, so the Width case expects IsString, IsObject and IsInlineCollection all to be
        /// false.
        /// </summary>
        public int Width { get; set; }
        /// <summary>
        /// The Inlines case expects IsInlineCollection for this property, whose type is the
        /// InlineCollection declared in this file.
        /// </summary>
        public InlineCollection Inlines { get; set; }
        public class Nested { }
    }

    /// <summary>
    /// Its parent lies in the same scope, so Parent is expected to be SampleControl's own TypeDef
    /// and ExternalParent to give a null class name.
    /// </summary>
    public class DerivedControl : SampleControl { }

    public class InlineCollection { }

    public class MetaDataScopeTests
    {
        private const string Ns = "MultiLang.Tests.MetaDataUtilCLR";

        private static MetaDataScope Open()
        {
            return new MetaData().OpenScope(typeof(SampleControl).Assembly.Location);
        }

        [Fact]
        public void OpenScope_ReadsTypesXmlnsAndReferences()
        {
            using (MetaDataScope scope = Open())
            {
                Assert.Equal(typeof(SampleControl).Assembly.GetName().Name, scope.Name);
                TypeDef t = scope.TypeDefs.GetByName(Ns + ".SampleControl");
                Assert.Equal(("SampleControl", Ns, "Caption"), (t.Name, t.Namespace, t.ContentProperty));
                // A nested type is expected under the outer type's full name joined to its own
                // name with '+'.
                Assert.NotNull(scope.TypeDefs.GetByName(Ns + ".SampleControl+Nested"));
                // <Module> is the metadata's pseudo-type for global members and must be left out
                // of the keys.
                Assert.DoesNotContain("<Module>", scope.TypeDefs.Keys);
                Assert.Contains(scope.XmlnsAttributes, x => x.XmlNamespace == "urn:multilang-tests" && x.ClrNamespace == Ns);
                Assert.Contains("MetaDataUtilCLR", scope.AssemblyRefs.Select(r => r.Name));

                // Disposing inside the using empties TypeDefs, and the using disposes again on
                // exit, so a second Dispose must not throw.
                scope.Dispose();
                Assert.Empty(scope.TypeDefs);
            }
        }

        [Theory]
        [InlineData("Caption", true, false, false)]
        [InlineData("Tag", false, true, false)]
        [InlineData("Width", false, false, false)]
        [InlineData("Inlines", false, false, true)]
        public void Properties_ReportTheirReturnType(string name, bool isString, bool isObject, bool isInlines)
        {
            using (MetaDataScope scope = Open())
            {
                PropertyDef p = scope.TypeDefs.GetByName(Ns + ".SampleControl").GetProperty(name);
                Assert.Equal((isString, isObject, isInlines), (p.IsString, p.IsObject, p.IsInlineCollection));
            }
        }

        [Fact]
        public void Parents_InScopeAndExternal()
        {
            using (MetaDataScope scope = Open())
            {
                TypeDef sample = scope.TypeDefs.GetByName(Ns + ".SampleControl");
                TypeDef derived = scope.TypeDefs.GetByName(Ns + ".DerivedControl");
                Assert.Same(sample, derived.Parent);
                derived.ExternalParent(out string cls, out AssemblyRef asm);
                Assert.Null(cls);

                sample.ExternalParent(out cls, out asm);
                Assert.Equal("System.Attribute", cls);
                Assert.Contains(asm, scope.AssemblyRefs);
                Assert.Equal("mscorlib", asm.Name);
            }
        }

        [Fact]
        public void OpenScope_FileWithoutMetadata_Throws()
        {
            string f = Path.GetTempFileName();
            File.WriteAllText(f, "no assembly");
            try
            {
                // Any exception type passes, because the text has no assembly metadata to read.
                Assert.ThrowsAny<Exception>(() => new MetaData().OpenScope(f));
            }
            finally
            {
                // Deletes the temp file even when the assertion fails.
                File.Delete(f);
            }
        }
    }
}
