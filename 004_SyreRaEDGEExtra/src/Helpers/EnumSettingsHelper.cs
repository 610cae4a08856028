/*
 * Reads enumeration values from the enum schemas included by an EDD format definition, and can
 * reorder one of them and save it. Every lookup walks the format's schema includes and keeps only
 * those whose location contains "-enum" in any case. It then scans their top-level simple types by
 * name and collects trimmed, non-blank enumeration facet values. GetEnumValueList and
 * MoveEnumValueToTop share FindEnumRestriction, which also returns the schema that holds the type
 * so it can be written back to its file.
 */
using System;
using SyreRa.EDP;
using SyreRa.EDP.DataElements;
using System.Collections.Generic;
using SyreRa.EDP.EarthCore;
using System.Xml.Schema;
using System.Linq;
using System.IO;

namespace SyreRa.EDGE.Extra.Helpers
{  
    public class EnumSettingsHelper 
    {
        /// <summary>
        /// Return a list of coc_groups from the subparts enum xml
        /// </summary>
        public static List<string> GetCOCGroups(EddFormatDefinition efd)
        {
            // Stays empty when no enum include defines coc_groups, so the method returns an empty
            // list, never null.
            List<string> cocGroups = new List<string>();
            foreach (XmlSchemaObject obj in efd.Schema.Includes)
            {                
                XmlSchemaInclude inc = obj as XmlSchemaInclude;
                if (inc.SchemaLocation.ToLower().Contains("-enum"))
                {
                    foreach (XmlSchemaObject subObj in inc.Schema.Items)
                    {
                        // The type name must equal "coc_groups" exactly, with case counted, unlike
                        // the case-insensitive lookups further down.
                        if (((XmlSchemaSimpleType)subObj).Name == "coc_groups")
                        {
                            foreach (XmlSchemaObject facObj in ((XmlSchemaSimpleTypeRestriction)((XmlSchemaSimpleType)subObj).Content).Facets)
                            {
                                // Only enumeration facets count; any other facets of the
                                // restriction are passed over by their runtime type name.
                                if (facObj.GetType().Name == "XmlSchemaEnumerationFacet")
                                {
                                    string val = ((XmlSchemaEnumerationFacet)facObj).Value.Trim();
                                    if (val.Length > 0)
                                    {
                                        cocGroups.Add(val);
                                    }
                                }
                            }
                            // Returns at the first coc_groups type found, so a later enum file
                            // defining it again is never read, even when this one gave no values.
                            return cocGroups;
                        }
                    }
                }
            }
            return cocGroups;
        }
        
        /// <summary>
        /// Works like GetCOCGroups for the exact type name "coc_members": only the first matching
        /// type is read, values are trimmed and non-blank, and the list is empty when none is
        /// found.
        /// </summary>
        public static List<string> GetCOCMembers(EddFormatDefinition efd)
        {
            List<string> cocMembers = new List<string>();
            foreach (XmlSchemaObject obj in efd.Schema.Includes)
            {
                XmlSchemaInclude inc = obj as XmlSchemaInclude;
                if (inc.SchemaLocation.ToLower().Contains("-enum"))
                {
                    foreach (XmlSchemaObject subObj in inc.Schema.Items)
                    {
                        if (((XmlSchemaSimpleType)subObj).Name == "coc_members")
                        {
                            foreach (XmlSchemaObject facObj in ((XmlSchemaSimpleTypeRestriction)((XmlSchemaSimpleType)subObj).Content).Facets)
                            {
                                if (facObj.GetType().Name == "XmlSchemaEnumerationFacet")
                                {
                                    string val = ((XmlSchemaEnumerationFacet)facObj).Value.Trim();
                                    if (val.Length > 0)
                                    {
                                        cocMembers.Add(val);
                                    }
                                }
                            }
                            return cocMembers;
                        }
                    }
                }
            }
            return cocMembers;
        }
        
        /// <summary>
        /// Search the needed enum file for the first value
        /// </summary>
        /// <param name="enumString"></param>
        public static string GetTopValue(EddFormatDefinition efd, string enumString)
        {
            // Stays empty when no enum file holds a type of that name.
            string topValue = string.Empty;
            foreach (XmlSchemaObject obj in efd.Schema.Includes)
            {
                XmlSchemaInclude inc = obj as XmlSchemaInclude;
                if (inc.SchemaLocation.ToLower().Contains("-enum"))
                {
                    foreach (XmlSchemaObject subObj in inc.Schema.Items)
                    {
                        // The name match ignores case, and the loops do not stop at a hit, so when
                        // several enum files define the type, the last one scanned sets the
                        // result.
                        if (string.Compare(((XmlSchemaSimpleType)subObj).Name, enumString, true) == 0)
                        {
                            // Takes the first enumeration facet in declaration order, which
                            // MoveEnumValueToTop rearranges; its value is trimmed but, unlike in
                            // the list methods, not checked for blank.
                            XmlSchemaEnumerationFacet values = ((XmlSchemaSimpleTypeRestriction)((XmlSchemaSimpleType)subObj).Content).Facets.OfType<XmlSchemaEnumerationFacet>().First();

                            if (values != null)
                            {
                                topValue = values.Value.Trim();
                            }
                        }
                    }
                }
            }
            return topValue;
        }

        /// <summary>
        /// Returns the enumeration values of the named type in the enum files, or null when no enum
        /// file defines that type.
        /// </summary>
        public static List<string> GetEnumValueList(Format format, string enumString)
        {
            XmlSchema enumSchema;
            XmlSchemaSimpleTypeRestriction restriction = FindEnumRestriction(format.Edd, enumString, out enumSchema);
            // Null here means no such type, while an existing type whose values are all blank
            // gives an empty list, so callers can tell the two apart.
            if (restriction == null)
            {
                return null;
            }
            return restriction.Facets.OfType<XmlSchemaEnumerationFacet>().Select(f => f.Value.Trim()).Where(v => v.Length > 0).ToList();
        }

        /// <summary>
        /// Moves the value to the first place of the named enumeration and writes the enum file back,
        /// so the first value keeps the last choice.
        /// </summary>
        public static void MoveEnumValueToTop(Format format, string enumString, string value)
        {
            XmlSchema enumSchema;
            XmlSchemaSimpleTypeRestriction restriction = FindEnumRestriction(format.Edd, enumString, out enumSchema);
            // The value must equal a facet's trimmed value exactly, with case counted, although
            // the type name was matched without case; an unknown type or value leaves the schema
            // and file untouched.
            XmlSchemaEnumerationFacet facet = restriction == null ? null : restriction.Facets.OfType<XmlSchemaEnumerationFacet>().FirstOrDefault(f => f.Value.Trim() == value);
            if (facet == null)
            {
                return;
            }
            // Removing the facet and inserting it at 0 keeps the others in order: with facets A,
            // B, C and value C, the result is C, A, B.
            restriction.Facets.Remove(facet);
            restriction.Facets.Insert(0, facet);
            // Only a schema loaded from a local file path is saved, and FileMode.Create overwrites
            // that whole file; otherwise the new order stays in memory only.
            if (!string.IsNullOrEmpty(enumSchema.SourceUri) && new Uri(enumSchema.SourceUri).IsFile)
            {
                using (FileStream stream = new FileStream(new Uri(enumSchema.SourceUri).LocalPath, FileMode.Create))
                {
                    enumSchema.Write(stream);
                }
            }
        }

        /// <summary>
        /// Returns the first matching restriction and its owning schema through enumSchema, or null
        /// with enumSchema left null. Includes with no loaded Schema are skipped. Items that are
        /// not simple types are filtered out rather than cast.
        /// </summary>
        private static XmlSchemaSimpleTypeRestriction FindEnumRestriction(EddFormatDefinition efd, string enumString, out XmlSchema enumSchema)
        {
            enumSchema = null;
            foreach (XmlSchemaInclude inc in efd.Schema.Includes.OfType<XmlSchemaInclude>())
            {
                if (inc.Schema != null && inc.SchemaLocation.ToLower().Contains("-enum"))
                {
                    foreach (XmlSchemaSimpleType type in inc.Schema.Items.OfType<XmlSchemaSimpleType>())
                    {
                        if (string.Compare(type.Name, enumString, true) == 0 && type.Content is XmlSchemaSimpleTypeRestriction)
                        {
                            enumSchema = inc.Schema;
                            return (XmlSchemaSimpleTypeRestriction)type.Content;
                        }
                    }
                }
            }
            return null;
        }
    }

}
