/*
 * Adds one string entry to a .resx file by rewriting the whole file. It keeps the old text in
 * memory, copies the existing metadata and resources into a fresh writer, then appends the new
 * entry and generates the file. It returns how many string resources were already present, not
 * counting the new one, and creates a missing file or folder.
 */
using System;
using System.Collections;
using System.ComponentModel.Design;
using System.IO;
using System.Resources;
using System.Linq;
using System.Collections.Generic;

namespace MultiLangCodeAnalyzer
{
    class ResxUtil
    {
        public int AddResourceString(string resourceName, string originalText, string resourceFilePath, ITypeResolutionService TypeResolver)
        {
            int numStringsInEnum = 0;
            // The old contents are read before the writer is opened on the same path, since the
            // writer produces the file anew and the existing entries would otherwise be lost.
            string existingContents = File.Exists(resourceFilePath) ? File.ReadAllText(resourceFilePath) : null;

            Directory.CreateDirectory(Path.GetDirectoryName(resourceFilePath));
            using (ResXResourceWriter writer = new ResXResourceWriter(resourceFilePath))
            {
                if (existingContents != null)
                {
                    // Collects the keys copied as metadata so the second pass does not also write
                    // them as resources.
                    HashSet<string> hs = new HashSet<string>();

                    using (ResXResourceReader reader = new ResXResourceReader(new StringReader(existingContents), TypeResolver))
                    {
                        reader.BasePath = Path.GetDirectoryName(resourceFilePath);
                        IDictionaryEnumerator dictionaryMetadata = reader.GetMetadataEnumerator();
                        while (dictionaryMetadata.MoveNext())
                        {
                            // An entry whose copy throws is skipped, and the loop goes on with the
                            // next one.
                            try
                            {
                                string key = dictionaryMetadata.Key.ToString();
                                // Metadata with a null value is neither written nor recorded in
                                // hs.
                                if (dictionaryMetadata.Value != null)
                                {
                                    string svalue = dictionaryMetadata.Value as string;
                                    if (svalue != null)
                                    {
                                        writer.AddMetadata(key, svalue);
                                    }
                                    else
                                    {
                                        byte[] barray = dictionaryMetadata.Value as byte[];
                                        if (barray != null)
                                        {
                                            writer.AddMetadata(key, barray);
                                        }
                                        else
                                        {
                                            writer.AddMetadata(key, dictionaryMetadata.Value);
                                        }
                                    }
                                    hs.Add(key);
                                }
                            }
                            catch (Exception)
                            {
                            }
                        }
                        reader.Close();
                    }

                    // Read existing resources
                    using (ResXResourceReader reader = new ResXResourceReader(new StringReader(existingContents), TypeResolver))
                    {
                        // Needs to be true else we read the DATA serialized (as a string), and dont read the value object data...
                        reader.UseResXDataNodes = true;
                        // Each resource comes back as a ResXDataNode, so it is written with its
                        // original type and data rather than as a deserialized object.
                        foreach (DictionaryEntry resourceValue in reader)
                        {
                            if (!hs.Contains(resourceValue.Key as string))
                            {
                                ResXDataNode v = ((ResXDataNode)resourceValue.Value);
                                writer.AddResource(v);

                                // Count the number of string resources
                                if (v.GetValueTypeName(TypeResolver).StartsWith("System.String", StringComparison.OrdinalIgnoreCase))
                                {
                                    // The type-name test ignores case and counts each copied node
                                    // whose type name starts with System.String, e.g. three
                                    // strings and one image give 3.
                                    numStringsInEnum++;
                                }
                            }
                        }

                        reader.Close();
                    }
                }

                // Add new string resource
                writer.AddResource(resourceName, originalText);

                // Write the .resx file
                writer.Generate();
                writer.Close();
            }

            // Zero when the file did not exist beforehand.
            return numStringsInEnum;
        }
    }
}
