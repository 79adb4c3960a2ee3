/*
 * Writes a resx with one string and one integer into a new temporary folder, runs the C# resource
 * code generator on it for namespace "Sample", and reads the Strings.designer.cs written beside
 * it.
 */
using System.IO;
using System.Resources;
using MultiLangCS;
using Xunit;

namespace MultiLang.Tests.MultiLangCS
{
    public class ResxCodeGeneratorCSTests
    {
        [Fact]
        public void GeneratesAPropertyForEachStringEntryOnly()
        {
            var dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;
            var resx = Path.Combine(dir, "Strings.resx");
            using (var w = new ResXResourceWriter(resx))
            {
                w.AddResource("Hello", "Hello world");
                w.AddResource("Count", 42);
            }

            new ResxCodeGeneratorCS().GenerateCodeCS(resx, "Sample", null);

            var code = File.ReadAllText(Path.Combine(dir, "Strings.designer.cs"));
            Assert.Contains("namespace Sample.Properties", code);
            Assert.Contains("new ResourceManager(\"Sample.Properties.Resources\"", code);
            Assert.Contains("public static string Hello => ResourceManager.GetString(\"Hello\", resourceCulture);", code);
            // Only string entries get a property, so the integer's name must appear nowhere in the
            // code.
            Assert.DoesNotContain("Count", code);
        }
    }
}
