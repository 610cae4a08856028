using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using SyreRa.EDP;
using SyreRa.EDP.IO;
using SyreRa.EDGE.Extra.Helpers;

namespace SyreRa.EDGE.Extra.Helpers
{
    /// <summary>
    /// Layout of the container labels.
    /// </summary>
    public static class LabelPrintingProject
    {
        /// <summary>
        /// Label fields held by a 2-D barcode, in this order, followed by the container number.
        /// </summary>
        public static readonly string[] BarcodeFields = { "sampleid", "mag", "task", "lab", "location", "sampleDate" };
    }
}

namespace SyreRa.EDGE.COC
{
    /// <summary>
    /// Gives each label row (one row per physical container) its barcode text. Rows of the same
    /// sample and MAG are numbered 1, 2, ... in order. With openWorkbook the labels are written to
    /// an Excel workbook in the temp folder, which is then opened for printing.
    /// </summary>
    public class ExcelLabelWriter
    {
        public enum BarcodeType
        {
            Linear,
            TwoD
        }

        private Dictionary<DataRow, string> _barcodes = new Dictionary<DataRow, string>();

        public ExcelLabelWriter(DataRowCollection labelRows, EddFormatDefinition formatDefinition, BarcodeType barcodeType, bool openWorkbook)
        {
            Dictionary<string, int> containerNumbers = new Dictionary<string, int>();
            foreach (DataRow labelRow in labelRows)
            {
                string key = labelRow["sampleid"] + "|" + labelRow["mag"];
                int number;
                containerNumbers.TryGetValue(key, out number);
                containerNumbers[key] = ++number;
                if (barcodeType == BarcodeType.TwoD)
                {
                    _barcodes[labelRow] = string.Join("|", LabelPrintingProject.BarcodeFields.Where(f => labelRow.Table.Columns.Contains(f)).Select(f => labelRow[f].ToString())) + "|" + number;
                }
                else
                {
                    _barcodes[labelRow] = labelRow["sampleid"] + "-" + number;
                }
            }

            if (openWorkbook && labelRows.Count > 0)
            {
                DataTable labels = labelRows[0].Table.Copy();
                labels.Columns.Add("barcode");
                for (int i = 0; i < labelRows.Count; i++)
                {
                    labels.Rows[i]["barcode"] = _barcodes[labelRows[i]];
                }
                DataSet workbook = new DataSet();
                workbook.Tables.Add(labels);
                string fileName = Path.Combine(Path.GetTempPath(), FileHelpers.SafeFileString("Labels " + DateTime.Now.ToString("yyyyMMdd HHmmss"), '_') + ".xlsx");
                ExcelFile.SaveWorkbook(fileName, workbook, formatDefinition != null ? formatDefinition.CommentIndicator : new string[] { "#" }, false, false);
                Process.Start(fileName);
            }
        }

        public Dictionary<DataRow, string> getBarcodeDictionary()
        {
            return _barcodes;
        }
    }
}
