using System;
using SyreRa.EDP;
using SyreRa.EDP.DataElements;
using System.Collections.Generic;
using SyreRa.EDP.EarthCore;
using System.Xml.Schema;
using System.Linq;

namespace SyreRa.EDGE.Extra.Helpers
{  
    /// <summary>
    /// Reads enumeration values from the included schema files whose location contains "-enum",
    /// matched case-insensitively.
    /// </summary>
    public class EnumSettingsHelper 
    {
        /// <summary>
        /// Return a list of coc_groups from the subparts enum xml
        /// </summary>
        public static List<string> GetCOCGroups(EddFormatDefinition efd)
        {
            List<string> cocGroups = new List<string>();
            foreach (XmlSchemaObject obj in efd.Schema.Includes)
            {                
                XmlSchemaInclude inc = obj as XmlSchemaInclude;
                // The as-cast gives null for an include that is not an XmlSchemaInclude, and the
                // next access then throws. Each item of an enum schema is cast straight to
                // XmlSchemaSimpleType, so any other item kind throws too.
                if (inc.SchemaLocation.ToLower().Contains("-enum"))
                {
                    foreach (XmlSchemaObject subObj in inc.Schema.Items)
                    {
                        if (((XmlSchemaSimpleType)subObj).Name == "coc_groups")
                        {
                            foreach (XmlSchemaObject facObj in ((XmlSchemaSimpleTypeRestriction)((XmlSchemaSimpleType)subObj).Content).Facets)
                            {
                                // Facets are compared by type name, so only enumeration facets are
                                // kept and other restrictions such as pattern or length are
                                // skipped.
                                if (facObj.GetType().Name == "XmlSchemaEnumerationFacet")
                                {
                                    string val = ((XmlSchemaEnumerationFacet)facObj).Value.Trim();
                                    if (val.Length > 0)
                                    {
                                        cocGroups.Add(val);
                                    }
                                }
                            }
                            return cocGroups;
                        }
                    }
                }
            }
            return cocGroups;
        }
        
        /// <summary>
        /// Works like GetCOCGroups for the coc_members type: it returns at the first match, or an
        /// empty list if no enum file defines that type.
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
            string topValue = string.Empty;
            foreach (XmlSchemaObject obj in efd.Schema.Includes)
            {
                XmlSchemaInclude inc = obj as XmlSchemaInclude;
                if (inc.SchemaLocation.ToLower().Contains("-enum"))
                {
                    foreach (XmlSchemaObject subObj in inc.Schema.Items)
                    {
                        if (string.Compare(((XmlSchemaSimpleType)subObj).Name, enumString, true) == 0)
                        {
                            // First() throws when the matched type has no enumeration facet, so
                            // the null check below never sees a null.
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
    }

}
