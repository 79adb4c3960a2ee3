/*
 * Reads a .resx file and writes a C# source file next to it that declares a Resources class in the
 * namespace's Properties sub-namespace. The emitted class creates its ResourceManager on first use
 * and exposes one static string property for each string-valued resource entry.
 */
namespace MultiLangCS
{
	using System.IO;
	using System.Collections;
	using System.ComponentModel.Design;
	using System.Text;
	using System.Resources;

	public class ResxCodeGeneratorCS
	{
		public void GenerateCodeCS(string resxFullPath, string namespaceName, ITypeResolutionService typeResolver)
		{
			string title = Path.GetFileNameWithoutExtension(resxFullPath);
			string resxDir = Path.GetDirectoryName(resxFullPath);
			// For example, "C:\p\Strings.resx" yields "C:\p\Strings.designer.cs".
			string outFile = title + ".designer.cs";

			// Passing false overwrites any existing output file instead of appending to it.
			using (var sw = new StreamWriter(Path.Combine(resxDir, outFile), false, Encoding.UTF8))
			{
                sw.WriteLine("namespace " + namespaceName + ".Properties");
				sw.WriteLine("{");
				sw.WriteLine("  using System;");
                sw.WriteLine("  using System.Resources;");
                sw.WriteLine("  using System.Globalization;");
                sw.WriteLine("  public class Resources");
				sw.WriteLine("  {");
				sw.WriteLine("    private static ResourceManager resourceMan;");
				sw.WriteLine("    private static CultureInfo     resourceCulture;");
                sw.WriteLine("");
				sw.WriteLine("    public static global::System.Resources.ResourceManager ResourceManager");
				sw.WriteLine("    {");
				sw.WriteLine("      get");
				sw.WriteLine("      {");
				sw.WriteLine("        if ( resourceMan == null )");
				sw.WriteLine("        {");
				sw.WriteLine("          resourceMan = new ResourceManager(\"" + namespaceName + ".Properties.Resources\", typeof(Resources).Assembly);");
				sw.WriteLine("        }");
				sw.WriteLine("        return resourceMan ;");
				sw.WriteLine("      }");
				sw.WriteLine("    }");
                sw.WriteLine("");
				sw.WriteLine("    public static CultureInfo Culture { get => resourceCulture; set => resourceCulture = value; }");
				sw.WriteLine("");
				using (ResXResourceReader reader = new ResXResourceReader(resxFullPath, typeResolver))
				{
					reader.BasePath = resxDir;
					// With data nodes enabled, each entry's value is a ResXDataNode, which the
					// cast below relies on, and its real type is resolved through typeResolver.
					reader.UseResXDataNodes = true;

					foreach (DictionaryEntry item in (IResourceReader)reader)
					{
						var key = item.Key.ToString();

						// Entries of any other type get no property. The key is emitted verbatim
						// as the member name, so it must be a valid C# identifier.
						if ((item.Value as ResXDataNode).GetValue(typeResolver) is string)
						{
							sw.WriteLine("    public static string " + key + " => ResourceManager.GetString(\"" + key + "\", resourceCulture);");
						}
					}
				}
				sw.WriteLine("  }");
				sw.WriteLine("}");
			}
		}
	}
}
