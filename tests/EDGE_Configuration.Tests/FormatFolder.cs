/*
 * Writes a small throwaway format to disk for the configuration tool's tests. Five text constants
 * hold a schema, its enumeration include, a configuration file, a reference-value package and a
 * plug-in schema. Write copies them into a new temp directory that has a Plugins subfolder, and
 * returns the schema's path. Callers get the folder back from that path, as the tests' teardown
 * does with Path.GetDirectoryName. Each call makes a separate folder. Nothing here removes it.
 */
using System;
using System.IO;

namespace EDGE_Configuration.Tests
{
    /// <summary>
    /// A small format "TestFmt" written to a temporary folder: schema, enumerations, configuration, reference values and
    /// the plug-in schema with its live-data section.
    /// </summary>
    public static class FormatFolder
    {
        /// <summary>
        /// The root element accepts FieldSample and Location rows in any number and order. Its
        /// xs:include names TestFmt-enum.xml, the same name Write gives Enums, so the yes_no type
        /// only resolves when both files sit side by side. The edp prefix is declared here, which
        /// lets callers add edp attributes to child elements.
        /// </summary>
        public const string Schema = @"<?xml version=""1.0"" encoding=""utf-8""?>
<xs:schema id=""TestFmt"" xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:msprop=""urn:schemas-microsoft-com:xml-msprop"" xmlns:edp=""urn:syrera-edp"">
  <xs:include schemaLocation=""TestFmt-enum.xml"" />
  <xs:element name=""TestFmt"" msprop:UppercaseKeyValues=""true"">
    <xs:complexType>
      <xs:choice maxOccurs=""unbounded"">
        <xs:element ref=""FieldSample"" />
        <xs:element ref=""Location"" />
      </xs:choice>
    </xs:complexType>
  </xs:element>
  <xs:element name=""FieldSample"" edp:group=""field"">
    <xs:complexType>
      <xs:sequence>
        <xs:element name=""sys_sample_code"" type=""xs:string"" />
        <xs:element name=""sample_type"" type=""yes_no"" minOccurs=""0"" />
        <xs:element name=""remark"" type=""xs:string"" minOccurs=""0"" default=""none"" />
      </xs:sequence>
    </xs:complexType>
  </xs:element>
  <xs:element name=""Location"" edp:group=""location"">
    <xs:complexType>
      <xs:sequence>
        <xs:element name=""sys_loc_code"" type=""xs:string"" />
        <xs:element name=""edge_update_yn"" type=""yes_no"" minOccurs=""0"" />
      </xs:sequence>
    </xs:complexType>
  </xs:element>
</xs:schema>
";

        /// <summary>
        /// yes_no and ConvertKeyFieldsToUpper both allow only Y or N, one character long; colour
        /// allows red, green or blue up to ten characters. The schema above refers only to yes_no.
        /// </summary>
        public const string Enums = @"<?xml version=""1.0"" encoding=""utf-8""?>
<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"" xmlns:edd=""http://www.syrera.com/support/edp/ff"">
  <xs:simpleType name=""yes_no"">
    <xs:restriction base=""xs:string"">
      <xs:maxLength value=""1"" />
      <xs:enumeration value=""Y"" />
      <xs:enumeration value=""N"" />
    </xs:restriction>
  </xs:simpleType>
  <xs:simpleType name=""colour"">
    <xs:restriction base=""xs:string"">
      <xs:maxLength value=""10"" />
      <xs:enumeration value=""red"" />
      <xs:enumeration value=""green"" />
      <xs:enumeration value=""blue"" />
    </xs:restriction>
  </xs:simpleType>
  <xs:simpleType name=""ConvertKeyFieldsToUpper"">
    <xs:restriction base=""xs:string"">
      <xs:maxLength value=""1"" />
      <xs:enumeration value=""Y"" />
      <xs:enumeration value=""N"" />
    </xs:restriction>
  </xs:simpleType>
</xs:schema>
";

        /// <summary>
        /// One tab entry named TabA. StandInFaultsTests clears Main's tab list after opening the
        /// format, so this entry does not survive there.
        /// </summary>
        public const string Config = @"<Config version=""6.5""><ITab><name>TabA</name><caption>Tab A</caption><visible>true</visible></ITab></Config>";

        /// <summary>
        /// Two rt_location_type rows, MW and SB. A column whose edp:lookup is
        /// rt_location_type.location_type_code points at this table and column.
        /// </summary>
        public const string Rvf = @"<package>
  <rt_location_type><location_type_code>MW</location_type_code></rt_location_type>
  <rt_location_type><location_type_code>SB</location_type_code></rt_location_type>
</package>";

        /// <summary>
        /// The live-data section is marked only by the Live Begin and Live End XML comments around
        /// the LiveData element.
        /// </summary>
        public const string Plugin = @"<?xml version=""1.0"" encoding=""utf-8""?>
<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema"">
  <!--Live Begin-->
  <xs:element name=""LiveData"" type=""xs:string"" />
  <!--Live End-->
</xs:schema>
";

        /// <summary>Writes the format to a new temporary folder and returns the schema path.</summary>
        public static string Write()
        {
            // The GUID in N form (32 hex digits, no dashes) gives each call its own folder name.
            string dir = Path.Combine(Path.GetTempPath(), "edge_config_" + Guid.NewGuid().ToString("N"));
            // Creating Plugins also creates dir, since CreateDirectory makes every missing parent.
            Directory.CreateDirectory(Path.Combine(dir, "Plugins"));
            File.WriteAllText(Path.Combine(dir, "TestFmt.xsd"), Schema);
            File.WriteAllText(Path.Combine(dir, "TestFmt-enum.xml"), Enums);
            File.WriteAllText(Path.Combine(dir, "TestFmt_Config.xml"), Config);
            File.WriteAllText(Path.Combine(dir, "TestFmt.rvf"), Rvf);
            File.WriteAllText(Path.Combine(dir, "Plugins", "Format.xsd"), Plugin);
            // The returned path is the schema. All other files are found next to it or in its
            // Plugins subfolder.
            return Path.Combine(dir, "TestFmt.xsd");
        }
    }
}
