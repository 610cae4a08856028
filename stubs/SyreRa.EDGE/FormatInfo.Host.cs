// Stand-in for the host's format-information interfaces a format's FormatInfo implements (SyreRa.EDGE.IFormatInfo*):
// its tabs, file attachments, geo tables, COC ids and sensor data.
using System.Collections.Generic;
using System.Data;

namespace SyreRa.EDGE
{
	public partial interface IFormatInfoTabProvider
	{
		List<string> GetITabNames();

		Forms.ITabForm CreateITabForm(string tabName);

		bool CanCreateITabForm(string tabName);
	}

	public partial interface IFormatInfoFile
	{
		string GetTableFile();

		string GetColumnFileName();

		DataRow[] GetFileRows(ref DataRow eddRow, ref DataRow infoRow);

		DataRow AddFileRow(ref DataRow eddRow, ref DataRow infoRow);
	}

	public partial interface IFormatInfoGeo
	{
		string GetTableGeoGroundwater();
		string GetTableGeoSample();
		string GetTableGeoSampleSpecimen();
		string GetTableGeoLithology();
		string GetTableGeoLithologyComponent();
		string GetColumnGeoClassification(string tableName);
		string GetColumnGeoDepth(string tableName);
		string GetColumnGeoLithologyMaterial(string tableName);
		string GetColumnGeoParentSampleNumber(string tableName);
		string GetColumnGeoSampleNumber(string tableName);
		DataRow[] GetSampleSpecimens(ref DataRow sampleRow);
	}

	public partial interface IFormatInfoCOCGeneration
	{
		string GenerateCOCId();
	}

	public partial interface IFormatInfoSensorDataReceiver
	{
	}
}
