/*
 * Reads export files from several field data loggers and instruments (comma, tab, space and XML
 * layouts) into a named EddTable of an EddFormatDefinition, with one public static method per
 * layout. Most of these methods first find a header line and fill marker rows, whose first cell
 * holds a tag such as "#casrn", "#units" or "#series", with each column's name or unit. They then
 * add one row per reading, with values placed in header order from column 1 or column 3 onward.
 * The barologger variants call the matching logger import and then rework its marker rows.
 * ImportGA2000 instead matches file columns to table columns by name and keeps a single stored
 * unit row, while InterpolatedValue estimates a value between timed rows.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Data;
using System.Windows.Forms;
using System.IO;
using System.Xml;
using SyreRa.EDP;
using SyreRa.EDGE.Extra;

namespace SyreRa.EDGE.Extra.DataLoggers
{
    /// <summary>
    /// Outcome of ImportGA2000: whether the file was read, and how its units met the stored ones.
    /// </summary>
    public struct GA2000Result
    {
        /// <summary>
        /// Set to true only after every reading line has been added; an exception anywhere in the
        /// import leaves it false, even if rows were already added.
        /// </summary>
        public bool ImportResult;
        /// <summary>
        /// Becomes true when a unit row already existed and a column that had no unit there
        /// receives one from the file; a unit row created by this import never sets it.
        /// </summary>
        public bool NewUnitSet;
        /// <summary>
        /// Becomes true when the file leaves a unit blank for a column whose stored unit is then
        /// kept unchanged.
        /// </summary>
        public bool OldUnitExists;
    }

    /// <summary>
    /// Holds no instance state: each method works only on the file it opens and the table it is
    /// handed, so calls are independent of one another.
    /// </summary>
    public class Import
    {

        /// <summary>
        /// Tags written into cell 0 of marker rows, so that rows carrying per-column metadata
        /// (location, logger, series names, units, offsets, depths) can be told apart from reading
        /// rows in the same table.
        /// </summary>
        const string COMMENT_SYS_LOC_CODE = "#sys_loc_code";
        const string COMMENT_LOGGER_ID = "#loggerid";
        const string COMMENT_SERIES = "#series";
        const string COMMENT_UNITS = "#units";
        const string COMMENT_OFFSET = "#Offset";
        const string COMMENT_CASRN = "#casrn";
        const string COMMENT_DEPTH = "#depth";
        const string COMMENT_DEPTH_UNIT = "#depth_unit";

        /// <summary>
        /// In a marker row, cell 0 holds the tag and cell 1 holds the first value; the per-column
        /// data cells are counted from COMMENT_DATA_POSITION.
        /// </summary>
        const int COMMENT_NAME_POSITION = 0;
        const int COMMENT_DATA_POSITION = 1;

        const int COLUMN_LIVE_DATE_POSITION = 0;
        const int COLUMN_LIVE_FIELD_POSITION = 1;

        /// <summary>
        /// Table columns that are addressed by name rather than by index, so they must exist in the
        /// target table for the methods that write them.
        /// </summary>
        const string COLUMN_DATE = "date";
        const string COLUMN_SYS_LOC_CODE = "sys_loc_code";        
        const string COLUMN_DEPTH = "depth";
        const string COLUMN_MODEL_SERIAL = "Model_Serial";
        const string COLUMN_TASK_CODE = "task_code";
        /// <summary>
        /// Tag that ImportGA2000 writes into the sys_loc_code column, not column 0, to mark the one
        /// row that stores units for that table.
        /// </summary>
        const string COMMENT_UNIT_ROW = "#Unit_Row";

        /// <summary>
        /// Readings in the column-3 layouts start at table column 3. ImportEXO1 adds 3 once an
        /// index passes 17, so its 16th field (3 + 15 = 18) goes to column 21 and columns 18 to 20
        /// are left out.
        /// </summary>
        const int COLUMN_DATA_FIELD_POSITION = 3;
        const int COLUMN_DATA_FIELD_END_POSITION = 17;

        /// <summary>
        /// Reads a comma export whose header line starts with "TIMESTAMP". Header cells written as
        /// "Name (unit)" become data columns: the name goes to the #casrn row and the unit to the
        /// #units row. Every later line is a reading with its site, date and the kept columns in
        /// order.
        /// </summary>
        public static bool ImportYSI556ProPlus(string fileName, EddFormatDefinition efd, string tableName)
        {
	        // Stays false unless a complete header was found, so a file without one returns false
	        // even if the read itself succeeded.
	        var retVal = false;

	        // The table lookup sits outside the try block, so anything it throws reaches the
	        // caller instead of turning into a false result.
	        var table = (EddTable)efd.Tables[tableName];
	        StreamReader sr = null;

	        try
	        {
		        sr = new StreamReader(fileName);
		        var isHeaderParsed = false;

		        // -1 means not seen yet; reading rows are only parsed after the header has set
		        // both of these to real field indexes.
		        var dateField = -1;
		        var siteField = -1;
		        // File field indexes of the measurement columns, in header order; entry i is
		        // written to table column 3 + i, matching where its name and unit were put.
		        var fields = new List<int>();

		        var line = sr.ReadLine();
		        DataRow dr = null;

		        while (line != null)
		        {
			        // Quotes are stripped before the split, so a quoted value that holds a comma
			        // is cut into two fields and shifts every field after it.
			        var lineFields = line.Replace("\"", string.Empty).Split(',');

			        // String.Split returns at least one element even for an empty line, so this
			        // test holds for every line, blank ones included.
			        if (lineFields.Count() > 0)
			        {
				        if (isHeaderParsed)
				        {
					        dr = table.NewRow();
					        // Once the header is known, every line is treated as a reading; a line
					        // with too few fields throws, the outer catch ends the import, rows
					        // already added stay in the table, and the method returns false.
					        dr[COLUMN_SYS_LOC_CODE] = lineFields[siteField];
					        DateTime tmpDate;
					        // A parseable timestamp is rewritten in the current culture's short
					        // "g" form (date plus short time); otherwise the raw text is stored as
					        // it stands.
					        if (DateTime.TryParse(lineFields[dateField].ToString(), out tmpDate))
					        {
						        dr[COLUMN_DATE] = tmpDate.ToString("g");
					        }
					        else
					        {
						        dr[COLUMN_DATE] = lineFields[dateField];
					        }

					        for (var i = 0; i <= fields.Count() - 1; i++)
					        {
						        dr[COLUMN_DATA_FIELD_POSITION + i] = lineFields[fields[i]];
					        }

					        table.Rows.Add(dr);
				        }
				        else
				        {
					        // Lines before the header are ignored unless their first cell starts
					        // with TIMESTAMP, compared without regard to case.
					        if (lineFields[0].ToUpper().StartsWith("TIMESTAMP"))
					        {
						        // Both marker rows are built first and added only if the header
						        // proves complete, so a line that starts like a header but lacks
						        // columns leaves nothing behind.
						        var commentCasRnRow = table.NewRow();
						        commentCasRnRow[0] = COMMENT_CASRN;

						        var commentUnitRow = table.NewRow();
						        commentUnitRow[0] = COMMENT_UNITS;

						        for (var i = 0; i <= lineFields.Count() - 1; i++)
						        {
							        if (!string.IsNullOrEmpty(lineFields[i]))
							        {
								        if (lineFields[i].ToUpper().StartsWith("TIMESTAMP"))
								        {
									        dateField = i;
								        }
								        else if (lineFields[i].ToUpper().StartsWith("SITE"))
								        {
									        siteField = i;
								        }
								        else if (!lineFields[i].ToUpper().StartsWith("COMMENT") && !lineFields[i].ToUpper().StartsWith("FOLDER") && !lineFields[i].ToUpper().StartsWith("UNIT ID"))
								        {
									        var wholeColTry = lineFields[i];
									        var openBracketpos1 = wholeColTry.IndexOf('(');
									        var closeBratpos1 = wholeColTry.LastIndexOf(')');
									        if (openBracketpos1 >= 0 && closeBratpos1 >= 0)
									        {
										        // For "Temp (C)", '(' is at index 5, so the name is
										        // Substring(0, 4) "Temp" (the character just before
										        // the bracket is dropped) and the unit is
										        // Substring(6, 1) "C". Both go to the same column 3
										        // + fields.Count, before the index is recorded.
										        commentCasRnRow[COLUMN_DATA_FIELD_POSITION + fields.Count()] = wholeColTry.Substring(0, openBracketpos1 - 1);
										        commentUnitRow[COLUMN_DATA_FIELD_POSITION + fields.Count()] = wholeColTry.Substring(openBracketpos1 + 1, closeBratpos1 - openBracketpos1 - 1);

										        fields.Add(i);
									        }
								        }
							        }
						        }

						        // The header counts only when a site column, a timestamp column
						        // and at least one measurement were found; otherwise the search
						        // moves on to the next TIMESTAMP line with the three indexes
						        // carried over.
						        if (fields.Count() > 0 && siteField >= 0 && dateField >= 0)
						        {
							        isHeaderParsed = true;

							        table.Rows.Add(commentCasRnRow);
							        table.Rows.Add(commentUnitRow);
						        }
					        }
				        }
			        }

			        line = sr.ReadLine();
		        }

		        if (isHeaderParsed)
		        {
			        retVal = true;
		        }
	        }
	        catch (System.Exception)
	        {
	        }
	        finally
	        {
		        if (sr != null)
		        {
			        sr.Close();
		        }
	        }

	        return retVal;
        }

        /// <summary>
        /// Reads a comma export whose header starts with "DATE TIME". The line right after the
        /// header gives the units and, in the date column, the exact date format used for the
        /// readings. Every other non-empty header cell is stored as a measurement name as it
        /// stands.
        /// </summary>
        public static bool ImportYSI6600v2(string fileName, EddFormatDefinition efd, string tableName)
        {
	        var retVal = false;

	        var table = (EddTable)efd.Tables[tableName];
	        StreamReader sr = null;

	        try
	        {
		        sr = new StreamReader(fileName);
		        var isHeaderParsed = false;

		        var dateField = -1;
		        var depthField = -1;
		        DateTime tmpDate;
		        // Filled from the unit line's date cell once the header is accepted, then used by
		        // every reading row.
		        var dateFormat = string.Empty;
		        var fields = new List<int>();

		        var line = sr.ReadLine();
		        DataRow dr = null;

		        while (line != null)
		        {
			        var lineFields = line.Replace("\"", string.Empty).Split(',');

			        if (lineFields.Count() > 0)
			        {
				        if (isHeaderParsed)
				        {
					        dr = table.NewRow();

					        // TryParseExact with a null provider uses the current culture and the
					        // format taken from the unit line; if that fails, a general parse is
					        // tried, and if both fail the date cell is left empty.
					        if (DateTime.TryParseExact(lineFields[dateField].ToString(), dateFormat, null, System.Globalization.DateTimeStyles.AssumeLocal, out tmpDate) || DateTime.TryParse(lineFields[dateField].ToString(), out tmpDate))
						        dr[COLUMN_DATE] = tmpDate.ToString("g");

                            // The depth column is optional; without it the depth cell stays empty.
                            if (depthField >= 0)
						        dr[COLUMN_DEPTH] = lineFields[depthField];

					        for (var i = 0; i <= fields.Count() - 1; i++)
					        {
						        dr[COLUMN_DATA_FIELD_POSITION + i] = lineFields[fields[i]];
					        }

					        table.Rows.Add(dr);
				        }
				        else
				        {
					        // Only a line whose first cell starts with DATE TIME is tried as the
					        // header; every earlier line is skipped.
					        if (lineFields[0].ToUpper().StartsWith("DATE TIME"))
					        {
						        var commentCasRnRow = table.NewRow();
						        commentCasRnRow[0] = COMMENT_CASRN;

						        for (var i = 0; i <= lineFields.Count() - 1; i++)
						        {
							        if (!string.IsNullOrEmpty(lineFields[i]))
							        {
								        if (lineFields[i].ToUpper().StartsWith("DATE TIME"))
								        {
									        dateField = i;
								        }
								        else if (lineFields[i].ToUpper().StartsWith("DEPTH"))
								        {
									        depthField = i;
								        }
								        else
								        {
									        // Any non-empty column that is not the date or depth
									        // becomes a measurement, and its whole header text is
									        // used as the #casrn name.
									        commentCasRnRow[COLUMN_DATA_FIELD_POSITION + fields.Count()] = lineFields[i];
									        fields.Add(i);
								        }
							        }
						        }

						        // Reading the unit line here consumes it, so the main loop's next
						        // ReadLine starts at the first reading. If the file ends right
						        // after the header, the null line throws into the catch and the
						        // method returns false.
						        if (fields.Count() > 0 && dateField >= 0)
						        {
							        line = sr.ReadLine();
							        lineFields = line.Replace("\"", string.Empty).Split(',');

							        var commentUnitRow = table.NewRow();
							        commentUnitRow[0] = COMMENT_UNITS;
							        for (var i = 0; i <= fields.Count() - 1; i++)
							        {
								        commentUnitRow[COLUMN_DATA_FIELD_POSITION + i] = lineFields[fields[i]];
							        }

							        if (depthField >= 0)
								        commentUnitRow[COLUMN_DEPTH] = lineFields[depthField];

							        // The unit line's cell under the date column is taken verbatim
							        // as the TryParseExact format for all readings.
							        dateFormat = lineFields[dateField];

							        isHeaderParsed = true;

							        table.Rows.Add(commentCasRnRow);
							        table.Rows.Add(commentUnitRow);
						        }
					        }
				        }
			        }

			        line = sr.ReadLine();
		        }

		        if (isHeaderParsed)
		        {
			        retVal = true;
		        }
	        }
	        catch (System.Exception)
	        {
	        }
	        finally
	        {
		        if (sr != null)
		        {
			        sr.Close();
		        }
	        }

	        return retVal;
        }

        /// <summary>
        /// EXO1 Multiparameter Sonde
        /// </summary>
        /// <param name="fileName"></param>
        /// <param name="efd"></param>
        /// <param name="tableName"></param>
        /// <returns></returns>
        public static bool ImportEXO1(string fileName, EddFormatDefinition efd, string tableName)
        {
	        // Reads a multiparameter sonde comma export whose header starts with "DATE". Each
	        // header cell is "Name unit" split on whitespace: the first word is the name and the
	        // rest is the unit, while the date and time headers give the parse format in brackets.
	        // A header needs a date, a site name and one measurement.
	        var retVal = false;

	        var table = (EddTable)efd.Tables[tableName];
	        StreamReader sr = null;

	        try
	        {
		        using (sr = new StreamReader(fileName))
		        {
			        var isHeaderParsed = false;

			        var dateField = -1;
			        var timeField = -1;
			        var depthField = -1;
			        var siteNameField = -1;
			        // Shared by the header loop and the reading loop; both apply the same jump
			        // past column 17, so a measurement's name, unit and values stay in one column.
			        var commentIndx = 0;
			        var dateFormat = string.Empty;
			        var dataValue = string.Empty;
			        var fields = new List<int>();

			        var line = sr.ReadLine();
			        DataRow dr = null;

			        while (line != null)
			        {
				        var lineFields = line.Replace("\"", string.Empty).Split(',');

				        if (lineFields.Count() > 0)
				        {
					        if (isHeaderParsed)
					        {
						        dr = table.NewRow();
						        DateTime tmpDate;
						        // Date and time come from separate columns and are joined with one
						        // space, to match the "date time" format built from their two
						        // headers.
						        dataValue = lineFields[dateField].ToString() + " " + lineFields[timeField].ToString();
						        if (DateTime.TryParseExact(dataValue, dateFormat, null, System.Globalization.DateTimeStyles.AssumeLocal, out tmpDate) || DateTime.TryParse(dataValue, out tmpDate))
						        {
							        dr[COLUMN_DATE] = tmpDate.ToString("g");
						        }

						        if (depthField >= 0)
						        {
							        dr[COLUMN_DEPTH] = lineFields[depthField];
						        }

						        if (siteNameField >= 0)
						        {
							        dr[COLUMN_SYS_LOC_CODE] = lineFields[siteNameField];
						        }

						        for (var i = 0; i <= fields.Count() - 1; i++)
						        {
							        // Same index rule as in the header: 3 + i, plus 3 once it
							        // passes 17.
							        commentIndx = COLUMN_DATA_FIELD_POSITION + i;
							        if (commentIndx > COLUMN_DATA_FIELD_END_POSITION)
							        {
								        commentIndx += 3;
							        }
							        dr[commentIndx] = lineFields[fields[i]];
						        }

						        table.Rows.Add(dr);
					        }
					        else
					        {
						        // Lines whose first cell starts with SONDE ID are skipped
						        // outright; of the rest, only one starting with DATE is tried as
						        // the header.
						        if (!lineFields[0].ToUpper().StartsWith("SONDE ID"))
						        {
							        if (lineFields[0].ToUpper().StartsWith("DATE"))
							        {
								        var commentCasRnRow = table.NewRow();
								        commentCasRnRow[0] = COMMENT_CASRN;

								        var commentUnitRow = table.NewRow();
								        commentUnitRow[0] = COMMENT_UNITS;

								        string[] dateArr = null;
								        for (var i = 0; i <= lineFields.Count() - 1; i++)
								        {
									        if (!string.IsNullOrEmpty(lineFields[i]))
									        {
										        if (lineFields[i].ToUpper().StartsWith("DATE"))
										        {
											        // Split() with no arguments splits on whitespace, so
											        // "Date (MM/DD/YYYY)" gives two parts and the
											        // bracket-stripped second part becomes the date
											        // format. Inserting at 0 keeps the date part before
											        // a time part already appended, whichever header
											        // comes first.
											        dateArr = lineFields[i].Split();
											        dateField = i;
											        if (dateArr.Length == 2)
											        {
												        dateFormat = dateFormat.Insert(0, dateArr[1].Trim().TrimStart('(').TrimEnd(')').Trim());
											        }
										        }
										        else if (!lineFields[i].ToUpper().StartsWith("TIME (FR"))
										        {
											        if (lineFields[i].ToUpper().StartsWith("TIME"))
											        {
												        var timeArr = lineFields[i].Split();
												        timeField = i;
												        // Only a two-part header such as "Time (HH:mm:ss)"
												        // adds to the format, joined with a space after the
												        // date part.
												        if (timeArr.Length == 2)
												        {
													        dateFormat += " " + timeArr[1].Trim().TrimStart('(').TrimEnd(')').Trim();
												        }
											        }
											        else if (lineFields[i].ToUpper().StartsWith("DEPTH"))
											        {
												        var depthArr = lineFields[i].Split();
												        depthField = i;
												        if (depthArr.Length > 1)
												        {
													        // The depth unit is everything after the first word;
													        // "Depth m" gives Substring(5).Trim(), "m", in the
													        // depth column of the #units row.
													        commentUnitRow[COLUMN_DEPTH] = lineFields[i].Substring(depthArr[0].Length).Trim();
												        }
											        }
											        else if (lineFields[i].ToUpper().StartsWith("SITE NAME"))
											        {
												        siteNameField = i;
											        }
											        else
											        {
												        // "Cond uS/cm" splits into "Cond" and "uS/cm": the
												        // first word goes to the #casrn row and the rest
												        // after it, trimmed, to the #units row. A one-word
												        // header gets a name but no unit.
												        var fieldComponents = lineFields[i].Split();
												        commentIndx = COLUMN_DATA_FIELD_POSITION + fields.Count();
												        if (commentIndx > COLUMN_DATA_FIELD_END_POSITION)
												        {
													        commentIndx += 3;
												        }
												        commentCasRnRow[commentIndx] = fieldComponents[0].Trim();
												        if (fieldComponents.Length > 1)
												        {
													        commentUnitRow[commentIndx] = lineFields[i].Substring(fieldComponents[0].Length).Trim();
												        }

												        fields.Add(i);
											        }
										        }
									        }
								        }

								        // The time column is not needed for the header to count,
								        // but reading rows index it, so a file with no time column
								        // fails on its first reading.
								        if (fields.Count() > 0 && dateField >= 0 && siteNameField >= 0)
								        {
									        isHeaderParsed = true;

									        table.Rows.Add(commentCasRnRow);
									        table.Rows.Add(commentUnitRow);
								        }
							        }
						        }
					        }
				        }

				        line = sr.ReadLine();
			        }

			        if (isHeaderParsed)
			        {
				        retVal = true;
			        }
			        else
			        {
				        // With no header found, the user is told through a message box and the
				        // method still returns false.
				        System.Windows.Forms.MessageBox.Show("Unable to process header line.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			        }
		        }
	        }
	        catch (System.Exception)
	        {
	        }
	        finally
	        {
		        if (sr != null)
		        {
			        sr.Close();
		        }
	        }

	        return retVal;
        }

        /// <summary>
        /// Reads a comma export whose header line starts with "NO". A column is kept when the cell
        /// after its name parses as a whole number. The line after the header holds the units one
        /// cell to the right of each name, and a "-" anywhere marks a missing value that leaves the
        /// cell empty.
        /// </summary>
        public static bool ImportHoribaU(string fileName, EddFormatDefinition efd, string tableName)
        {
            var retVal = false;

            EddTable table = (EddTable)efd.Tables[tableName];
            StreamReader sr = null;

            try
            {
                sr = new StreamReader(fileName);
                bool isHeaderParsed = false;

                int dateField = -1;
                int timeField = -1;
                int siteField = -1;
                int depthField = -1;
                int tmpInt;
                // Field indexes of the name cells, not the number cells; reading values are taken
                // from these same indexes.
                List<int> fields = new List<int>();

                string line = sr.ReadLine();
                string[] lineFields;
                DataRow commentCasRnRow;

                DataRow dr = null;

                while (line != null)
                {
                    lineFields = line.Replace("\"", string.Empty).Split(',');

                    if (lineFields.Count() > 0)
                    {
                        if (isHeaderParsed)
                        {
                            dr = table.NewRow();
                            DateTime tmpDate;
                            // Date and time sit in separate columns and are joined with a space
                            // before a general parse; if the parse fails, the date cell stays
                            // empty.
                            if (DateTime.TryParse(lineFields[dateField] + " " + lineFields[timeField], out tmpDate))
                                dr[COLUMN_DATE] = tmpDate.ToString("g");
                            dr[COLUMN_SYS_LOC_CODE] = lineFields[siteField];
                            // The test is > 0, so a depth column at index 0 would not be read; "-"
                            // leaves the depth cell empty.
                            if (depthField > 0 && !lineFields[depthField].Equals("-"))
                                dr[COLUMN_DEPTH] = lineFields[depthField];

                            for (var i = 0; i <= fields.Count() - 1; i++)
                            {
                                if (!lineFields[fields[i]].Equals("-"))
                                    dr[COLUMN_DATA_FIELD_POSITION + i] = lineFields[fields[i]];
                            }

                            table.Rows.Add(dr);
                        }
                        else
                        {
                            // Only a line whose first cell starts with NO, ignoring case, is tried
                            // as the header.
                            if (lineFields[0].ToUpper().StartsWith("NO"))
                            {
                                commentCasRnRow = table.NewRow();
                                commentCasRnRow[0] = COMMENT_CASRN;


                                for (var i = 0; i <= lineFields.Count() - 1; i++)
                                {
                                    if (!string.IsNullOrEmpty(lineFields[i]))
                                    {
                                        // Date, time and site are matched on the whole cell text
                                        // (ignoring case), not on a prefix as in the other
                                        // readers.
                                        if (lineFields[i].ToUpper().Equals("DATE"))
                                        {
                                            dateField = i;
                                        }
                                        else if (lineFields[i].ToUpper().Equals("TIME"))
                                        {
                                            timeField = i;
                                        }
                                        else if (lineFields[i].ToUpper().Equals("SITE"))
                                        {
                                            siteField = i;
                                        }
                                        else if (int.TryParse(lineFields[i],out tmpInt))
                                        {
                                            if (lineFields[i-1].ToUpper().StartsWith("DEPTH"))
                                            {
                                                depthField = i-1;
                                            }
                                            else 
                                            {
                                                commentCasRnRow[COLUMN_DATA_FIELD_POSITION + fields.Count()] = lineFields[i-1];
                                                fields.Add(i-1);
                                            }
                                        }

                                    }
                                }

                                // The header needs date, time, site and a measurement; only then
                                // is the next line consumed as the unit line.
                                if (fields.Count() > 0 && dateField >= 0 && timeField >= 0 && siteField >= 0)
                                {
                                    line = sr.ReadLine();
                                    lineFields = line.Replace("\"", string.Empty).Split(',');

                                    var commentUnitRow = table.NewRow();
                                    commentUnitRow[0] = COMMENT_UNITS;
                                    for (var i = 0; i <= fields.Count() - 1; i++)
                                    {
                                        // The unit of name cell k is read from cell k + 1, the
                                        // position that held the number in the header.
                                        if (!lineFields[fields[i] + 1].Equals("-"))
                                            commentUnitRow[COLUMN_DATA_FIELD_POSITION + i] = lineFields[fields[i] + 1];
                                    }

                                    isHeaderParsed = true;

                                    table.Rows.Add(commentCasRnRow);
                                    table.Rows.Add(commentUnitRow);
                                }
                            }
                        }
                    }

                    line = sr.ReadLine();
                }

                if (isHeaderParsed)
                    retVal = true;
            }
            catch (System.Exception)
            {
            }
            finally
            {
                if (sr != null)
                    sr.Close();
            }

            return retVal;
        }

        /// <summary>
        /// Import SmarTroll M+P
        /// </summary>
        /// <param name="fileName">Name of the file from which to read data</param>
        /// <param name="efd">Format definition holding the table to which to write data</param>
        /// <param name="tableName">Name of the table to which to write data</param>
        public static bool ImportSmarTrollMP(string fileName, EddFormatDefinition efd, string tableName)
        {
            // Starts true and is returned unchanged whenever the file could be read, even if it
            // was empty.
            bool retVal = true;

            EddTable table = (EddTable)efd.Tables[tableName];
            string equipment = "";

            List<string> contentsInList = new List<string>();
            try
            {
                // The whole file is read at once, so the fixed line positions below can be indexed
                // directly.
                contentsInList = File.ReadAllLines(fileName).ToList(); //Read all lines in the file into a list of strings
            }
            catch
            {
                // A read failure returns false before any row is added.
                return false;
            }


            if (contentsInList.Count > 0)
            {
                List<string> equipmentsInList = contentsInList[2].Trim().Split(',').ToList();
                if (equipmentsInList.Count == 2)
                {
                    equipment = equipmentsInList[1].Trim();
                }

                //Set the list of masses
                List<string> masses = contentsInList[9].Split(',').ToList();
                // Starts at 1, so the first kept header goes to column 2. With "Created,Pressure
                // (PSI)", Created moves the index to 2 and Pressure goes to column 3, the same
                // column that data field 1 fills (3 + 1 - 1).
                int dataColumnIndex = 1;

                DataRow newSeries = table.NewRow();
                DataRow newUnit = table.NewRow();

                newSeries[COMMENT_NAME_POSITION] = COMMENT_CASRN;
                newUnit[COMMENT_NAME_POSITION] = COMMENT_UNITS;

                foreach (var mass in masses)
                {
                    // All words but the last form the name, and the last word carries the unit in
                    // brackets: "Pressure (PSI)" gives "Pressure" and Substring(1, 3) "PSI".
                    List<string> unitOrDateAndTime = mass.Trim().Split(' ').ToList();
                    string wholeColTry = "";
                    string massValueandCategory = "";
                    if (unitOrDateAndTime.Count > 1)
                    {
                        for (var i = 0; i < unitOrDateAndTime.Count - 1; ++i)
                        {
                            if (i == 0)
                            {
                                wholeColTry = unitOrDateAndTime[i];
                            }
                            else
                            {
                                wholeColTry = wholeColTry + " " + unitOrDateAndTime[i];
                            }
                        }
                        massValueandCategory = unitOrDateAndTime[unitOrDateAndTime.Count - 1];

                        int openBracketpos = massValueandCategory.IndexOf('(');
                        int closeBratpos = massValueandCategory.LastIndexOf(')');

                        newSeries[COMMENT_DATA_POSITION + dataColumnIndex] = wholeColTry;
                        newUnit[COMMENT_DATA_POSITION + dataColumnIndex] = massValueandCategory.Substring(openBracketpos + 1, closeBratpos - openBracketpos - 1);

                        dataColumnIndex++;
                    }
                    else
                    {
                        // A one-word header advances the column only when it is CREATED (in any
                        // case); other one-word headers take no column.
                        if (mass.ToUpper().Equals("CREATED"))
                        {
                            dataColumnIndex++;
                        }
                    }
                }

                table.Rows.Add(newSeries);
                table.Rows.Add(newUnit);

                for (var i = 10; i < contentsInList.Count; ++i)
                {
                    DataRow newRow = table.NewRow();
                    List<string> dataInList = contentsInList[i].Split(',').ToList();
                    bool shallContinue = false;
                    newRow[COLUMN_SYS_LOC_CODE] = equipment;
                    for (var j = 0; j < dataInList.Count; ++j)
                    {
                        if (j == 0)
                        {
                            // A line with an empty first cell is treated as having no reading and
                            // is not added.
                            if (string.IsNullOrEmpty(dataInList[j]))
                            {
                                shallContinue = true;
                                break;
                            }
                            // A date that does not parse leaves DateTime's default value, which is
                            // then written and the row still added.
                            DateTime sampledate = new DateTime();
                            try
                            {
                                sampledate = DateTime.Parse(dataInList[j]);
                            }
                            catch
                            { }
                            // In this custom format "/" is replaced by the current culture's date
                            // separator, so the stored text follows the machine's settings.
                            newRow[COLUMN_DATE] = sampledate.ToString("dd/MM/yyyy HH:mm");

                        }
                        else
                        {
                            // Field j goes to column 2 + j, so field 1 lines up with the first
                            // header column computed above.
                            newRow[COLUMN_DATA_FIELD_POSITION + j - 1] = dataInList[j];
                        }
                    }
                    if (!shallContinue)
                    {
                        table.Rows.Add(newRow);
                    }
                    
                }
            }
            return retVal;

        }

        public static bool ImportLevelTroll(string fileName, EddFormatDefinition efd, string tableName)
        {
            EddTable table = (EddTable)efd.Tables[tableName];
            string paramname = "";
            string equipment = "";

            DataTable epc_Table;


            List<string> contentsInList = new List<string>();
            try
            {
                contentsInList = File.ReadAllLines(fileName).ToList(); //Read all lines in the file into a list of strings
            }
            catch
            {
                return false;
            }


            if (contentsInList.Count > 0)
            {
                List<string> equipmentsInList = contentsInList[6].Trim().Split('\t').ToList();
                if (equipmentsInList.Count > 1)
                {
                    equipment = equipmentsInList[equipmentsInList.Count - 1].Trim();
                }

                // The first rt_lookup row of this type names the table to search (lookup_desc) and
                // the column in it whose value becomes the location code (lookup_code).
                DataRow[] rows = efd.package.Tables["rt_lookup"].Select(string.Format("lookup_type = '{0}'", "Insitu_LevelTroll"));

                if (rows.Count() > 0)
                {
                    DataRow c_row = rows[0];
                    string codedescTab = c_row["lookup_desc"].ToString();
                    string codecodeCol = c_row["lookup_code"].ToString();

                    epc_Table = efd.package.Tables[codedescTab];

                    if (epc_Table != null)
                    {
                        // Single quotes are doubled so the equipment code can sit inside the
                        // quoted filter expression.
                        DataRow[] tmprows = epc_Table.Select(string.Format("equipment_code = '{0}'", equipment.Replace("'", "''")));
                        if (tmprows.Count() > 0)
                        {
                            paramname = tmprows[0][codecodeCol].ToString();
                        }

                    }
                    else
                    {
                        // With no matching table the user is warned and the location code stays
                        // empty, but the import goes on.
                        MessageBox.Show("Unable to find matching data in rt_lookup", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }

                }


                // Used as the series line index when no line contains "Chan[1]".
                int serie_pos = 41;
                //Locate the position to strat looking for the name of the series
                for (var i = 0; i < contentsInList.Count; ++i)
                {
                    if (contentsInList[i].Contains("Chan[1]"))
                    {
                        serie_pos = i + 1;
                        break;
                    }
                }

                //Set the name of the series
                List<string> seriesInList = contentsInList[serie_pos].Split('\t').ToList();
                // Empty cells are removed from both lists, so positions in them follow the
                // non-empty cells only, not the file columns.
                seriesInList.RemoveAll(item => string.IsNullOrEmpty(item));

                //Set the lsit of data units
                List<string> dataUnitsInList = contentsInList[serie_pos + 1].Split('\t').ToList();
                dataUnitsInList.RemoveAll(item => string.IsNullOrEmpty(item));

                List<string> dataColumnsInList = new List<string>();
                int datathstart = -1;
                string wholeColTry = "";
                string dataunit = "";
                for (var i = 0; i < dataUnitsInList.Count; ++i)
                {
                    // The first unit cell starting with "ET" supplies the first series; any unit
                    // cells before it are dropped.
                    if (dataUnitsInList[i].Trim().StartsWith("ET"))
                    {
                        datathstart = i + 1;
                        wholeColTry = dataUnitsInList[i].Trim();
                        
                        break;
                    }
                   
                }
                if (datathstart == -1)
                {
                    // Without an ET unit the method returns before adding any row.
                    return false;
                }
                int openBracketpos = wholeColTry.IndexOf('(');
                int closeBratpos = wholeColTry.LastIndexOf(')');

                // For "ET (sec)", '(' is at 3 and ')' at 7, giving unit Substring(4, 3) "sec" and
                // name "ET".
                dataunit = wholeColTry.Substring(openBracketpos + 1, closeBratpos - openBracketpos - 1);
                wholeColTry = wholeColTry.Substring(0, openBracketpos).Trim();
                dataColumnsInList.Insert(0, dataunit);

                // The ET name and unit are put at the front of both lists, so index i pairs a name
                // with its unit.
                seriesInList.Insert(0, wholeColTry);

                for (int i = datathstart; i < dataUnitsInList.Count; ++i)
                {
                    dataColumnsInList.Add(dataUnitsInList[i])

                    ;
                }

                int tmpint = 0;
                DataRow pointer_row = table.NewRow();
                DataRow newSeries = table.NewRow();
                DataRow logID = table.NewRow();
                DataRow sys_loc_code = table.NewRow();

                pointer_row[COMMENT_NAME_POSITION] = COMMENT_SERIES;
                newSeries[COMMENT_NAME_POSITION] = COMMENT_UNITS;
                logID[COMMENT_NAME_POSITION] = COMMENT_LOGGER_ID;
                sys_loc_code[COMMENT_NAME_POSITION] = COMMENT_SYS_LOC_CODE;

                // Both lists are indexed with the same i, so fewer units than names throws out of
                // the method, as there is no try block here.
                for (int i = 0; i < seriesInList.Count; ++i)
                {

                    pointer_row[COMMENT_DATA_POSITION + tmpint] = seriesInList[i];
                    newSeries[COMMENT_DATA_POSITION + tmpint] = dataColumnsInList[i];
                    sys_loc_code[COMMENT_DATA_POSITION + tmpint] = paramname;

                    tmpint++;

                }

                // The logger ID is stored only once, in the first data cell.
                logID[COMMENT_DATA_POSITION] = equipment;
                
                // The marker rows are added in this order: location code, logger ID, series names,
                // units.
                table.Rows.Add(sys_loc_code);
                table.Rows.Add(logID);
                table.Rows.Add(pointer_row);
                table.Rows.Add(newSeries);

                // Readings start three lines after the series names: the names, the units and one
                // more line are passed over.
                for (var i = serie_pos + 3; i < contentsInList.Count; ++i)
                {
                    DataRow newRow = table.NewRow();
                    List<string> dataInList = contentsInList[i].Trim().Split('\t').ToList();
                    string date = "";
                    string time = "";
                    DateTime sampledate = new DateTime();
                    for (var j = 0; j < dataInList.Count; ++j)
                    {
                        if (j == 0)//date
                        {
                            date = dataInList[j].Trim();
                        }
                        if (j == 1)//time
                        {
                            time = dataInList[j].Trim();
                            // The date and time must match "MM/dd/yy HH:mm:ss" under the invariant
                            // culture; a mismatch throws FormatException, which is not caught
                            // here.
                            sampledate = DateTime.ParseExact(date + " " + time, "MM/dd/yy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None);
                            newRow[COLUMN_DATE] = sampledate.ToString();

                        }
                        if (j > 1)
                        {

                            // Field j goes to column j - 1, so field 2, the first value, lands in
                            // column 1 under the first series name.
                            newRow[j -1] = dataInList[j];

                        }
                    }
                    table.Rows.Add(newRow);
                }



            }
            return false;
        }


        /// <summary>
        /// Reads a space-separated file: it adds one #series row labelled "Test Series", then one
        /// row per line. Field 1 goes to column 1, fields 2 and 3 joined with a space go to column
        /// 0, and field 4 goes to column 2; field 0 is not read.
        /// </summary>
        public static bool ImportTestData(string fileName, EddFormatDefinition efd, string tableName)
        {
	        var table = (EddTable)efd.Tables[tableName];
	        // Keys are field positions in a line and values are table column indexes; field 3 has
	        // no key because it is consumed together with field 2.
	        var colOrderDict = new Dictionary<int, int>();

	        //DAT_PERIOD, DAT_NAME, datum_date, DAT_TIME, DATVALUE
	        colOrderDict.Add(1, 1);
	        colOrderDict.Add(2, 0);
	        colOrderDict.Add(4, 2);
	        
	        StreamReader sr = null;

	        try
	        {
		        sr = new StreamReader(fileName);
		        var isHeaderParsed = false;
		        var cols = new List<int>();

		        var line = sr.ReadLine();
		        DataRow dr = null;

		        while (line != null)
		        {
			        var lineFields = line.Split(' ');

			        if (lineFields.Count() > 0)
			        {
				        if (!isHeaderParsed)
				        {
					        var commentSeriesRow = table.NewRow();
					        commentSeriesRow[0] = COMMENT_SERIES;
					        // colOrderDict holds 3 entries, so columns 1 and 2 receive the label.
					        for (var i = 1; i <= colOrderDict.Count() - 1; i++)
					        {
						        commentSeriesRow[i] = "Test Series";
					        }

					        table.Rows.Add(commentSeriesRow);

					        // The series row is added only once, before the first reading line.
					        isHeaderParsed = true;
				        }

				        dr = table.NewRow();
				        for (var i = 1; i <= lineFields.Count() - 1; i++)
				        {
					        if (i == 2)
					        {
						        // The extra i++ steps past field 3, so the loop resumes at field
						        // 4. A line with more than five fields reaches a key that does not
						        // exist, and the exception ends the import.
						        dr[colOrderDict[i]] = (lineFields[i] + " " + lineFields[i + 1]);
						        i++;
					        }
					        else
					        {
						        dr[colOrderDict[i]] = lineFields[i];
					        }
				        }


				        table.Rows.Add(dr);

				        // The next line is read inside the if, which is safe because Split returns
				        // at least one element for every line.
				        line = sr.ReadLine();
			        }
		        }
	        }
	        catch (System.Exception)
	        {
	        }

	        return false;
        }

        /// <summary>
        /// Reads a comma export whose first line starts with "TOA5" and carries the station name.
        /// The "TIMESTAMP" line gives the series names and the line after it their units, while the
        /// next line is skipped. Every later line is a reading with its timestamp in column 0 and
        /// the series values from column 1.
        /// </summary>
        public static bool ImportTOA5(string fileName, EddFormatDefinition efd, string tableName)
        {
	        var retVal = false;

	        var table = (EddTable)efd.Tables[tableName];
	        StreamReader sr = null;

	        try
	        {
		        sr = new StreamReader(fileName);
		        var isHeaderParsed = false;
		        // The timestamp is taken from field 0 of every reading.
		        var tsField = 0;
		        var fields = new List<int>();

		        var line = sr.ReadLine();
		        DataRow dr = null;

		        while (line != null)
		        {
			        var lineFields = line.Replace("\"", string.Empty).Split(',');

			        if (lineFields.Count() > 0)
			        {
				        if (isHeaderParsed)
				        {
					        dr = table.NewRow();
					        dr[0] = lineFields[tsField];
					        for (var i = 0; i <= fields.Count() - 1; i++)
					        {
						        dr[1 + i] = lineFields[fields[i]];
					        }
					        table.Rows.Add(dr);
				        }
				        else
				        {
					        if (lineFields[0].ToUpper().StartsWith("TOA5"))
					        {
						        // The same cell, field 1 of the TOA5 line, fills both the location
						        // code row and the logger ID row.
						        if (!string.IsNullOrEmpty(lineFields[1]))
						        {
							        dr = table.NewRow();
							        dr[0] = COMMENT_SYS_LOC_CODE;
							        dr[1] = lineFields[1];

							        table.Rows.Add(dr);
						        }

						        if (!string.IsNullOrEmpty(lineFields[1]))
						        {
							        dr = table.NewRow();
							        dr[0] = COMMENT_LOGGER_ID;
							        dr[1] = lineFields[1];

							        table.Rows.Add(dr);
						        }
					        }
					        else
					        {
						        if (lineFields[0].ToUpper().StartsWith("TIMESTAMP"))
						        {
							        dr = table.NewRow();
							        dr[0] = COMMENT_SERIES;

							        var fieldIndx = 0;
							        // Starting at 2 skips the timestamp and the field after it, so
							        // those two are never stored as series.
							        for (var i = 2; i <= lineFields.Count() - 1; i++)
							        {
								        if (!string.IsNullOrEmpty(lineFields[i]))
								        {
									        // Stops before the last two table columns: with a
									        // 10-column table, at most 7 series fit, in columns 1
									        // to 7.
									        if (1 + fieldIndx >= dr.ItemArray.Count() - 2)
									        {
										        break;
									        }
									        dr[1 + fieldIndx] = lineFields[i];
									        fields.Add(i);
									        fieldIndx++;
								        }
							        }

							        // Readings are parsed only if at least one series was found,
							        // but the series and units rows are added either way.
							        if (fieldIndx > 0)
							        {
								        isHeaderParsed = true;
							        }

							        table.Rows.Add(dr);

							        // The unit line is consumed here; if the file ends at this
							        // point, the null throws into the catch and the result is
							        // false.
							        lineFields = sr.ReadLine().Replace("\"", string.Empty).Split(',');
							        dr = table.NewRow();
							        dr[0] = COMMENT_UNITS;

							        for (var i = 0; i <= fields.Count() - 1; i++)
							        {
								        dr[1 + i] = lineFields[fields[i]];
							        }

							        table.Rows.Add(dr);

							        sr.ReadLine(); // Skip the Stastics line
						        }
					        }
				        }
			        }

			        line = sr.ReadLine();
		        }

		        if (isHeaderParsed)
		        {
			        retVal = true;
		        }
	        }
	        catch (System.Exception)
	        {
	        }
	        finally
	        {
		        if (sr != null)
		        {
			        sr.Close();
		        }
	        }

	        return retVal;
        }

        public static bool ImportSolinstloggerXml(string fileName, EddFormatDefinition efd, string tableName)
        {
	        // Never changes after this line, so the result is false however many rows were added.
	        var retVal = false;

	        var table = (EddTable)efd.Tables[tableName];
	        DataRow dr = null;
	        var tmpField1 = string.Empty;
	        var tmpField2 = string.Empty;
	        string tmpField3, tmpField4, tmpField5;
	        var location = string.Empty;
	        var serialNumber = string.Empty;

	        // These three marker rows are filled while the channel headers are read and are added
	        // only when the data element is reached, so the headers must come before the data.
	        var unitRow = table.NewRow();
	        unitRow[0] = COMMENT_UNITS;
	        var serieRow = table.NewRow();
	        serieRow[0] = COMMENT_SERIES;
	        var transformRow = table.NewRow();
	        transformRow[0] = COMMENT_OFFSET;

	        // The reader moves forward only; each element is handled when the reader meets it,
	        // with no going back.
	        var xmlReader = XmlReader.Create(new StreamReader(fileName, System.Text.Encoding.GetEncoding(1250)));
	        while (xmlReader.Read())
	        {
		        // Self-closing elements carry no content and are skipped.
		        if (xmlReader.NodeType == System.Xml.XmlNodeType.Element && !xmlReader.IsEmptyElement)
		        {
			        switch (xmlReader.Name.ToLower())
			        {
				        case "instrument_info":
					        // Reads until the closing instrument_info tag, and also stops at the
					        // first self-closing element met inside.
					        while (xmlReader.Read() && !xmlReader.IsEmptyElement && !(xmlReader.NodeType == XmlNodeType.EndElement && xmlReader.Name.ToLower().Equals("instrument_info")))
					        {
						        if (xmlReader.NodeType == XmlNodeType.Element)
						        {
							        if (xmlReader.Name.ToLower().Equals("serial_number"))
							        {
								        // The first Read moves to the element's text, whose Value
								        // is the serial number; the second moves past it.
								        xmlReader.Read();
								        serialNumber = xmlReader.Value;
								        xmlReader.Read();
							        }
						        }
					        }
					        break;

				        case "instrument_info_data_header":
					        while (xmlReader.Read() && !xmlReader.IsEmptyElement && !(xmlReader.NodeType == XmlNodeType.EndElement && xmlReader.Name.ToLower().Equals("instrument_info_data_header")))
					        {
						        if (xmlReader.NodeType == XmlNodeType.Element)
						        {
							        if (xmlReader.Name.ToLower().Equals("location"))
							        {
								        xmlReader.Read();
								        location = xmlReader.Value;
								        xmlReader.Read();
							        }
						        }
					        }
					        break;
				        case "ch1_data_header":
					        // Channel n fills column n of the series and unit rows, matching the
					        // chn values of each log entry.
					        ProcessSolinstloggerXmlChannelHeader(xmlReader, "ch1_data_header", out tmpField1, out tmpField2, out tmpField3);
					        serieRow[1] = tmpField1;
					        unitRow[1] = tmpField2;
					        if (!string.IsNullOrEmpty(tmpField3))
					        {
						        transformRow[1] = tmpField3;
					        }
					        break;
				        case "ch2_data_header":
					        ProcessSolinstloggerXmlChannelHeader(xmlReader, "ch2_data_header", out tmpField1, out tmpField2, out tmpField4);
					        serieRow[2] = tmpField1;
					        unitRow[2] = tmpField2;
					        if (!string.IsNullOrEmpty(tmpField4))
					        {
						        transformRow[1] = tmpField4;
					        }
					        break;
				        case "ch3_data_header":
					        ProcessSolinstloggerXmlChannelHeader(xmlReader, "ch3_data_header", out tmpField1, out tmpField2, out tmpField5);
					        serieRow[3] = tmpField1;
					        unitRow[3] = tmpField2;
					        if (!string.IsNullOrEmpty(tmpField5))
					        {
						        transformRow[1] = tmpField5;
					        }
					        break;

				        case "data":

					        dr = table.NewRow();
					        dr[COMMENT_NAME_POSITION] = COMMENT_LOGGER_ID;
					        // The logger ID is "serial_location", for example "1234_Well1"; the
					        // barologger variant later cuts it at the underscore.
					        dr[COMMENT_DATA_POSITION] = string.Format("{0}_{1}", serialNumber, location);
					        table.Rows.Add(dr);

					        dr = table.NewRow();
					        dr[COMMENT_NAME_POSITION] = COMMENT_SYS_LOC_CODE;
					        dr[COMMENT_DATA_POSITION] = location;
					        table.Rows.Add(dr);

					        table.Rows.Add(serieRow);
					        table.Rows.Add(unitRow);
					        // The offset row is added only when some channel gave an offset; an
					        // unset cell is DBNull, whose ToString is empty.
					        if (!string.IsNullOrEmpty(transformRow[1].ToString()))
					        {
						        table.Rows.Add(transformRow);
					        }

					        while (xmlReader.Read() && !xmlReader.IsEmptyElement && !(xmlReader.NodeType == XmlNodeType.EndElement && xmlReader.Name.ToLower().Equals("data")))
					        {
						        if (xmlReader.NodeType == XmlNodeType.Element)
						        {
							        if (xmlReader.Name.ToLower().Equals("log"))
							        {
								        dr = table.NewRow();

								        // The date is cleared for each log entry before its
								        // children are read.
								        tmpField1 = string.Empty;

								        while (xmlReader.Read() && !xmlReader.IsEmptyElement && !(xmlReader.NodeType == XmlNodeType.EndElement && xmlReader.Name.ToLower().Equals("log")))
								        {
									        // The switch sees every node inside the log, including
									        // text and end nodes; only the start elements of known
									        // names match a case.
									        switch (xmlReader.Name.ToLower())
									        {
										        case "date":
											        xmlReader.Read();
											        tmpField1 = xmlReader.Value;
											        xmlReader.Read();
											        break;
										        case "time":
											        xmlReader.Read();
											        tmpField2 = xmlReader.Value;
											        xmlReader.Read();
											        break;
										        case "ch1":
											        xmlReader.Read();
											        dr[1] = xmlReader.Value;
											        xmlReader.Read();
											        break;
										        case "ch2":
											        xmlReader.Read();
											        dr[2] = xmlReader.Value;
											        xmlReader.Read();
											        break;
										        case "ch3":
											        xmlReader.Read();
											        dr[3] = xmlReader.Value;
											        xmlReader.Read();
											        break;
									        }
								        }

								        // Date and time are joined with a space into column 0 as
								        // text, without any parsing.
								        dr[0] = string.Format("{0} {1}", tmpField1, tmpField2);

								        table.Rows.Add(dr);
							        }
						        }
					        }
					        break;
			        }
		        }
	        }

	        xmlReader.Close();

	        return retVal;
        }

        /// <summary>
        /// Runs the XML logger import into the same table, then reworks its first location and
        /// logger ID marker rows: it removes the location row and cuts the logger ID at its first
        /// underscore, so "1234_Well1" becomes "1234".
        /// </summary>
        public static bool ImportSolinstBarologgerXml(string fileName, EddFormatDefinition efd, string tableName)
        {
	        var retVal = false;
	        var identifierFound = false;

	        DataRow marker = null;

	        // The import's return value is not used; the rows are examined whatever it added.
	        ImportSolinstloggerXml(fileName, efd, tableName);

	        foreach (DataRow dr in efd.Tables[tableName].Rows)
	        {
		        // Rows are tested with IsNull first, so reading rows with an empty column 0 are
		        // passed over.
		        if (!dr.IsNull(0) && dr[0].ToString().StartsWith(COMMENT_SYS_LOC_CODE))
		        {
			        marker = dr;
			        // The flag is set by whichever tag is found first, so the loop stops when the
			        // second tagged row is reached.
			        if (identifierFound)
			        {
				        break;
			        }
			        identifierFound = true;
		        }
		        else if (!dr.IsNull(0) && dr[0].ToString().StartsWith(COMMENT_LOGGER_ID))
		        {
			        dr[1] = dr[1].ToString().Split('_')[0];
			        if (identifierFound)
			        {
				        break;
			        }
			        identifierFound = true;
		        }
	        }

	        if (marker != null)
	        {
		        // The row is removed after the loop because changing Rows while a foreach
		        // enumerates it throws.
		        efd.Tables[tableName].Rows.Remove(marker);
	        }

	        return retVal;
        }

        /// <summary>
        /// Reads a channel header element up to its closing tag.
        /// </summary>
        /// <param name="xmlReader"></param>
        /// <param name="breakElementName"></param>
        /// <param name="series"></param>
        /// <param name="unit"></param>
        /// <param name="offset"></param>
        public static void ProcessSolinstloggerXmlChannelHeader(XmlReader xmlReader, string breakElementName, out string series, out string unit, out string offset)
        {
	        // All three outputs start empty, so a channel header that lacks an element yields an
	        // empty string for it.
	        unit = string.Empty;
	        series = string.Empty;
	        offset = string.Empty;

	        // Reads until the closing tag named by breakElementName, and also stops at the first
	        // self-closing element met inside.
	        while (xmlReader.Read() && !xmlReader.IsEmptyElement && !(xmlReader.NodeType == XmlNodeType.EndElement && xmlReader.Name.ToLower().Equals(breakElementName)))
	        {
		        switch (xmlReader.Name.ToLower())
		        {
			        case "unit":
				        xmlReader.Read();
				        unit = xmlReader.Value;
				        xmlReader.Read();
				        break;
			        case "identification":
				        xmlReader.Read();
				        series = xmlReader.Value;
				        xmlReader.Read();
				        break;
			        case "parameters":
				        // Reads until the next node named parameters that is either an end tag or
				        // not self-closing, taking the Val attribute of any offset element on the
				        // way.
				        while (xmlReader.Read() && !(xmlReader.Name.ToLower().Equals("parameters") && (xmlReader.IsEmptyElement == false || xmlReader.NodeType == XmlNodeType.EndElement)))
				        {
					        if (xmlReader.Name.ToLower().Equals("offset"))
					        {
						        // GetAttribute returns null when the attribute is absent, which
						        // callers test with IsNullOrEmpty.
						        offset = xmlReader.GetAttribute("Val");
					        }
				        }
				        break;
		        }
	        }

	        return;
        }

        /// <summary>
        /// Reads a comma export in two stages on one reader. ProcessSolinstloggerHeader consumes
        /// the header lines and adds the marker rows, and then each later line becomes a reading.
        /// Date and time are joined in column 0 and the channel values go to columns 1 onward.
        /// </summary>
        public static bool ImportSolinstlogger(string fileName, EddFormatDefinition efd, string tableName)
        {
            bool retVal = false;

            EddTable table = (EddTable)efd.Tables[tableName];

            StreamReader sr = null;

            try
            {
                sr = new StreamReader(fileName);

                string line;
                string[] lineFields;
                DataRow dr = null;

                // The header routine stops right after the DATE line, so the loop below starts on
                // the first reading.
                HeaderDetails hd = ProcessSolinstloggerHeader(sr, table);

                if (hd.Date >= 0 && hd.Time >= 0 && hd.columns.Count() >= 0)
                {
                    // BeginLoadData turns off notifications, index upkeep and constraints while
                    // the rows are added, and EndLoadData turns them back on.
                    table.BeginLoadData();
                    retVal = true;
                    while ((line = sr.ReadLine()) != null)
                    {
                        lineFields = line.Replace("\"", string.Empty).Split(',');

                        if (lineFields.Count() > 0)
                        {
                            dr = table.NewRow();
                            // Date and time are stored as joined text, without parsing.
                            dr[0] = string.Format("{0} {1}",lineFields[hd.Date],lineFields[hd.Time]);
                            for (var i = 0; i <= hd.columns.Count() - 1; i++)
                            {
                                // Channel i of the header goes to column 1 + i, the same column
                                // its name and unit were given.
                                dr[1 + i] = lineFields[hd.columns[i]];
                            }
                            table.Rows.Add(dr);
                        }
                    }
                    table.EndLoadData();

                }
            }
            catch (System.Exception)
            {
                retVal = false;
            }
            finally
            {
                if (sr != null)
                    sr.Close();
            }

            return retVal;
        }

        /// <summary>
        /// Runs the comma logger import into the same table, then removes the first location row
        /// and cuts the logger ID at its first underscore, in the same way as the XML barologger
        /// variant.
        /// </summary>
        public static bool ImportSolinstBarologger(string fileName, EddFormatDefinition efd, string tableName)
        {
	        var retVal = false;
	        var identifierFound = false;

	        DataRow marker = null;

	        // The result of the import is not used; the marker rows are reworked whatever it
	        // added.
	        ImportSolinstlogger(fileName, efd, tableName);

	        foreach (DataRow dr in efd.Tables[tableName].Rows)
	        {
		        if (!dr.IsNull(0) && dr[0].ToString().StartsWith(COMMENT_SYS_LOC_CODE))
		        {
			        marker = dr;
			        if (identifierFound)
			        {
				        break;
			        }
			        identifierFound = true;
		        }
		        else if (!dr.IsNull(0) && dr[0].ToString().StartsWith(COMMENT_LOGGER_ID))
		        {
			        dr[1] = dr[1].ToString().Split('_')[0];
			        if (identifierFound)
			        {
				        break;
			        }
			        identifierFound = true;
		        }
	        }

	        if (marker != null)
	        {
		        // Removed after the loop because changing Rows during the foreach would throw.
		        efd.Tables[tableName].Rows.Remove(marker);
	        }

	        return retVal;            
        }

        public static bool ImportLevelTroll500(string fileName, EddFormatDefinition efd, string tableName)
        {
            EddTable table = (EddTable)efd.Tables[tableName];
            string paramname = "";
            string equipment = "";
            string depthvalue = "";
            DataTable epc_Table;


            List<string> contentsInList = new List<string>();
            try
            {
                contentsInList = File.ReadAllLines(fileName).ToList(); //Read all lines in the file into a list of strings
            }
            catch (IOException)
            {
                // A file held by another process is reported to the user, then the method goes on
                // with an empty list and returns true with no rows added.
                MessageBox.Show("The file you had selected is currently used by another process. Please try again.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            catch
            {
                return false;
            }


            if (contentsInList.Count > 0)
            {
                List<string> equipmentsInList = contentsInList[15].Trim().Split(',').ToList();
                if (equipmentsInList.Count > 1)
                {
                    equipment = equipmentsInList[1].Trim();
                }

                // The lookup works as in ImportLevelTroll, but with the Insitu_Level500 lookup
                // type.
                DataRow[] rows = efd.package.Tables["rt_lookup"].Select(string.Format("lookup_type = '{0}'", "Insitu_Level500"));

                if (rows.Count() > 0)
                {
                    DataRow c_row = rows[0];
                    string codedescTab = c_row["lookup_desc"].ToString();
                    string codecodeCol = c_row["lookup_code"].ToString();

                    epc_Table = efd.package.Tables[codedescTab];

                    if (epc_Table != null)
                    {
                        DataRow[] tmprows = epc_Table.Select(string.Format("equipment_code = '{0}'", equipment.Replace("'", "''")));
                        if (tmprows.Count() > 0)
                        {
                            paramname = tmprows[0][codecodeCol].ToString();
                        }

                    }
                    else
                    {
                        MessageBox.Show("Unable to find matching data in rt_lookup", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }

                }

                List<string> depthunits = contentsInList[73].Trim().Split(',').ToList();
                if (depthunits.Count > 1)
                {
                    string depthunit = depthunits[1].Trim();
                }
                List<string> comments = contentsInList[14].Trim().Split(',').ToList();
                if (comments.Count > 1)
                {
                    depthvalue = comments[1].Trim();
                }

                //Set the name of the series
                int serie_pos = 2;

                //Set the lsit of data units
                List<string> dataheaders = contentsInList[73 + serie_pos].Split(',').ToList();

                DataRow pointer_row = table.NewRow();
                DataRow newSeries = table.NewRow();
                DataRow depth = table.NewRow();
                DataRow depthUnit = table.NewRow();
                DataRow logID = table.NewRow();
                DataRow sys_loc_code = table.NewRow();

                pointer_row[COMMENT_NAME_POSITION] = COMMENT_SERIES;
                newSeries[COMMENT_NAME_POSITION] = COMMENT_UNITS;
                depth[COMMENT_NAME_POSITION] = COMMENT_DEPTH;
                depthUnit[COMMENT_NAME_POSITION] = COMMENT_DEPTH_UNIT;
                logID[COMMENT_NAME_POSITION] = COMMENT_LOGGER_ID;
                sys_loc_code[COMMENT_NAME_POSITION] = COMMENT_SYS_LOC_CODE;

                // A blank or whitespace value counts as absent, so the equipment is used instead.
                if (string.IsNullOrWhiteSpace(depthvalue))
                {
                    logID[COMMENT_DATA_POSITION] = equipment;
                }
                else
                {
                    logID[COMMENT_DATA_POSITION] = depthvalue;
                }

                table.Rows.Add(logID);

                // The depth and depth-unit rows are added even when no field has text; they then
                // carry only their tags.
                for (int i = COMMENT_DATA_POSITION; i < depthunits.Count; ++i)
                {
                    if (!depthunits[i].Equals(string.Empty))
                    {
                        List<string> depthandunit = depthunits[i].Trim().Split(' ').ToList();
                        //the last block is the unit
                        string wholeColTry = depthandunit[depthandunit.Count - 1];
                        // For "12.5ft", depthval becomes "12.5" and depthunt becomes "ft".
                        string depthval = Regex.Replace(wholeColTry, "[^0-9.]", "");
                        string depthunt = Regex.Replace(wholeColTry, "[^A-Za-z]+", "");
                        // The tag is written into the named date column as well as cell 0.
                        depth[COLUMN_DATE] = COMMENT_DEPTH;
                        depthUnit[COLUMN_DATE] = COMMENT_DEPTH_UNIT;
                        // Field i goes to column i, as in the data rows. Field 0 sits under
                        // the date and is skipped, so column 0 keeps the marker.
                        depth[i] = depthval;
                        depthUnit[i] = depthunt;
                    }
                }

                table.Rows.Add(depth);
                table.Rows.Add(depthUnit);

                // Series start at column 3 (COMMENT_DATA_POSITION + 2). A "Seconds" header
                // moves them one column back and puts Elapsed Time in the column before them.
                // The location code is written under each series, Elapsed Time included.
                int tmpint = serie_pos;
                foreach(string hdr in dataheaders)
                {
	                List<string> series = hdr.Trim().Split(' ').ToList();

	                // A header with spaces other than "Date and Time" is a series whose last word
	                // holds the unit in brackets: "Pressure (PSI)" gives name "Pressure" and unit
	                // "PSI" at column 1 + tmpint.
	                if ((series.Count > 1) && (!hdr.Equals("Date and Time")))
                    {
                        string wholeColTry = "";
                        string dataunit = "";
                        for (var j = 0; j < series.Count - 1; ++j)
                        {
                            if (j == 0)
                            {
                                wholeColTry = series[j];
                            }
                            else
                            {
                                wholeColTry = wholeColTry + " " + series[j];
                            }
                        }
                        dataunit = series[series.Count - 1];

                        int openBracketpos = dataunit.IndexOf('(');
                        int closeBratpos = dataunit.LastIndexOf(')');

                        pointer_row[COMMENT_DATA_POSITION + tmpint] = wholeColTry;
                        newSeries[COMMENT_DATA_POSITION + tmpint] = dataunit.Substring(openBracketpos + 1, closeBratpos - openBracketpos - 1);
                        sys_loc_code[COMMENT_DATA_POSITION + tmpint] = paramname;
                        tmpint++;
	                }
	                else if ((!hdr.ToUpper().Contains("DATE AND TIME")) && (hdr.ToUpper().Contains("SECONDS")))
                    {
                        tmpint--;
                        pointer_row[tmpint] = "Elapsed Time";
                        newSeries[tmpint] = "Seconds";
                        sys_loc_code[tmpint] = paramname;

			        }
                    


                }
                table.Rows.Add(pointer_row);
                table.Rows.Add(newSeries);
                // The location code row is added last here, after the series and units rows,
                // unlike the order used in ImportLevelTroll.
                table.Rows.Add(sys_loc_code);

                for (var i = 73 + 3; i < contentsInList.Count; ++i)
                {
                    DataRow newRow = table.NewRow();
                    List<string> dataInList = contentsInList[i].Split(',').ToList();
                    bool shallContinue = false;
                    for (var j = 0; j < dataInList.Count; ++j)
                    {
                        if (j == 0)
                        {
                            // A line with an empty first cell is treated as having no reading and
                            // is not added.
                            if (string.IsNullOrEmpty(dataInList[j]))
                            {
                                shallContinue = true;
                                break;
                            }
                            DateTime sampledate = new DateTime();
                            // A date that does not parse leaves DateTime's default value, which is
                            // still written to the row.
                            if (DateTime.TryParse(dataInList[j], out sampledate))
                            {
                                sampledate = DateTime.Parse(dataInList[j]);
                            }
                            newRow[COLUMN_DATE] = sampledate.ToString();
                        }
                        else
                        {
                            // Field j goes to column j, the column where its series name was
                            // written.
                            newRow[COMMENT_DATA_POSITION + j - 1] = dataInList[j];
                        }
                    }
                    if (!shallContinue)
                    {
                        table.Rows.Add(newRow);
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Consumes lines up to and including the first one starting with DATE, adding marker rows
        /// as their tags are met, and returns the field positions used by the readings. Any line
        /// that matches no tag is taken as a channel name, so a later UNIT line stores that
        /// channel's unit, which the DATE line then looks up by column name.
        /// </summary>
        private static HeaderDetails ProcessSolinstloggerHeader(StreamReader sr, EddTable solinstTable)
        {
            HeaderDetails retVal = new HeaderDetails();
            retVal.columns = new List<int>();
            DataRow comment = null;
            string sysLocCd = string.Empty;
            string loggerSerialNumber = string.Empty;
            string channelName = string.Empty;
            string tmpField = string.Empty;
            string line;
            string[] lineFields;
            // Maps a channel name to its unit; the first unit seen for a name is kept. Lookups are
            // case-sensitive, so a column name must match the channel line exactly after its
            // trailing colon is trimmed.
            Dictionary<string, string> headerUnitsLookupDictionary = new Dictionary<string, string>();

            while ((line = sr.ReadLine()) != null)
            {
                lineFields = line.Replace("\"", string.Empty).Split(',');
                if (lineFields.Length != 0)
                {

                    tmpField = lineFields[0].ToUpper();
                    if (tmpField.StartsWith("DATE"))
                    {
                        comment = solinstTable.NewRow();
                        comment[0] = COMMENT_SERIES;
                        DataRow commentunit = solinstTable.NewRow();
                        commentunit[0] = COMMENT_UNITS;
                        // Date and time are fixed at fields 0 and 1, and channel values start at
                        // field 3, so field 2 is never read.
                        retVal.Date = 0;
                        retVal.Time = 1;
                        var x = 0;
                        for (var j = 3; j < lineFields.Length; j++)
                        {
                            if (!string.IsNullOrEmpty(lineFields[j]))
                            {
                                retVal.columns.Add(j);
                                string name = lineFields[j].TrimEnd(':').Trim();
                                comment[1 + x] = name;
                                if (headerUnitsLookupDictionary.ContainsKey(name))
                                    commentunit[1 + x] = headerUnitsLookupDictionary[name];
                                x++;
                            }
                        }
                        solinstTable.Rows.Add(comment);
                        solinstTable.Rows.Add(commentunit);

                        comment = solinstTable.NewRow();
                        comment[0] = COMMENT_LOGGER_ID; 
                        // Uses only the serial number and location from lines before DATE; either
                        // part is empty if its line was not found.
                        comment[1] = string.Format("{0}_{1}",loggerSerialNumber,sysLocCd);
                        solinstTable.Rows.Add(comment);
                        // Stops here so the caller's reader is positioned at the first reading.
                        break;
                    }
                    else if (tmpField.StartsWith("LOCATION"))
                    {
                        // The location is on the next line, which is consumed here; a file ending
                        // at this point gives a null line and throws.
                        lineFields = sr.ReadLine().Replace("\"", string.Empty).Split(',');
                        if (lineFields.Count() > 0)
                        {
                            if (!string.IsNullOrEmpty(lineFields[0]))
                            {
                                comment = solinstTable.NewRow();
                                comment[0] = COMMENT_SYS_LOC_CODE;
                                comment[1] = sysLocCd = lineFields[0].TrimEnd(':').Trim();
                                solinstTable.Rows.Add(comment);
                            }
                        }
                    }
                    else if (tmpField.StartsWith("OFFSET"))
                    {
                        // "Offset: 1.25 m" splits at ':' into " 1.25 m", whose first word "1.25"
                        // is kept as written, provided it parses as a double in the current
                        // culture.
                        lineFields = lineFields[0].Split(':');
                        if (lineFields.Length > 1)
                        {
                            lineFields = lineFields[1].Trim().Split(' ');
                            double tmpDec = 0;
                            if (double.TryParse(lineFields[0], out tmpDec))
                            {
                                comment = solinstTable.NewRow();
                                comment[0] = COMMENT_OFFSET;
                                comment[1] = lineFields[0];
                                solinstTable.Rows.Add(comment);
                            }
                        }
                    }
                    else if (tmpField.StartsWith("SERIAL_NUMBER"))
                    {
                        // The serial number is on the next line, which is consumed here.
                        lineFields = sr.ReadLine().Replace("\"", string.Empty).Split(',');
                        if (lineFields.Count() > 0)
                        {
                            if (!string.IsNullOrEmpty(lineFields[0]))
                            {
                                loggerSerialNumber = lineFields[0].TrimEnd(':').Trim();;
                            }
                        }
                    }

                    else if (tmpField.StartsWith("UNIT"))
                    {
                        // "Unit: m" stores "m" for the channel named on the most recent untagged
                        // line; any line starting with UNIT is treated this way.
                        lineFields = lineFields[0].Split(':');
                        if (lineFields.Length > 1)
                        {
                            if (!string.IsNullOrEmpty(lineFields[1]) && !headerUnitsLookupDictionary.ContainsKey(channelName))
                            {
                                headerUnitsLookupDictionary.Add(channelName, lineFields[1].Trim());
                            }
                        }
                    }
                    else
                    {
                        // A line matching none of the tags, such as "Level:", becomes the current
                        // channel name "Level".
                        channelName = lineFields[0].TrimEnd(':').Trim();
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Reads a gas analyser comma export. A line before the header that holds "Serial No" is the
        /// instrument line and goes whole into Model_Serial. The header line starts with "ID" and
        /// names the columns, the next line holds their units, and each later line is a reading:
        /// its cells go to the table columns of the same name, sys_loc_code takes the ID and
        /// task_code the given task. The units go to the table's unit row ("#Unit_Row" in
        /// sys_loc_code): a unit from the file replaces the stored one, and NewUnitSet tells that a
        /// unit left blank before has been set; a unit the file leaves blank keeps the stored one,
        /// which OldUnitExists tells.
        /// </summary>
        public static GA2000Result ImportGA2000(string fileName, EddFormatDefinition efd, string tableName, string taskCode)
        {
            GA2000Result result = new GA2000Result();
            EddTable table = (EddTable)efd.Tables[tableName];

            try
            {
                // Quotes are removed from every line before any split, so quoted cells split on
                // their commas like unquoted ones.
                List<string> lines = File.ReadAllLines(fileName).Select(l => l.Replace("\"", string.Empty)).ToList();
                // The header is the first line whose first cell is ID, ignoring case; a units line
                // must follow it or nothing is imported and ImportResult stays false.
                int header = lines.FindIndex(l => l.Split(',')[0].Trim().ToUpper().Equals("ID"));
                if (header < 0 || header + 1 >= lines.Count)
                {
                    return result;
                }
                // The model serial is the whole text of the last line before the header that
                // contains "Serial No" (case-sensitive), or empty if there is none.
                string modelSerial = lines.Take(header).LastOrDefault(l => l.Contains("Serial No")) ?? string.Empty;

                List<string> names = lines[header].Split(',').Select(n => n.Trim()).ToList();
                string[] units = lines[header + 1].Split(',');

                // Deleted rows are skipped because reading a field of a deleted DataRow throws.
                DataRow unitRow = table.Rows.Cast<DataRow>().FirstOrDefault(r => r.RowState != DataRowState.Deleted && r[COLUMN_SYS_LOC_CODE].ToString().StartsWith(COMMENT_UNIT_ROW));
                bool isNewUnitRow = unitRow == null;
                if (isNewUnitRow)
                {
                    unitRow = table.NewRow();
                    unitRow[COLUMN_SYS_LOC_CODE] = COMMENT_UNIT_ROW;
                }
                for (var i = 0; i < names.Count; ++i)
                {
                    // Header names with no table column of that name are ignored, both here and
                    // for the readings.
                    if (names[i].Length == 0 || !table.Columns.Contains(names[i]))
                    {
                        continue;
                    }
                    string unit = i < units.Length ? units[i].Trim() : string.Empty;
                    // An unset cell is DBNull, whose ToString is empty, so it counts as having no
                    // unit.
                    bool hasUnit = unitRow[names[i]].ToString().Length > 0;
                    if (unit.Length > 0)
                    {
                        // If an existing unit row had CH4 blank and the file gives "%", the unit
                        // is written and NewUnitSet becomes true; a unit row created by this
                        // import never sets the flag.
                        result.NewUnitSet |= !isNewUnitRow && !hasUnit;
                        unitRow[names[i]] = unit;
                    }
                    else
                    {
                        result.OldUnitExists |= hasUnit;
                    }
                }
                if (isNewUnitRow)
                {
                    // A new unit row is added only after it has been filled, so it joins the table
                    // complete.
                    table.Rows.Add(unitRow);
                }

                for (var i = header + 2; i < lines.Count; ++i)
                {
                    string[] fields = lines[i].Split(',');
                    // Lines whose cells are all blank are skipped; a line of bare commas counts as
                    // blank.
                    if (fields.All(f => f.Trim().Length == 0))
                    {
                        continue;
                    }
                    DataRow dr = table.NewRow();
                    for (var j = 0; j < names.Count && j < fields.Length; ++j)
                    {
                        if (names[j].Length > 0 && table.Columns.Contains(names[j]))
                        {
                            // Empty cells are stored as DBNull rather than as empty strings.
                            dr[names[j]] = fields[j].Trim().Length > 0 ? (object)fields[j].Trim() : DBNull.Value;
                        }
                    }
                    // The reading's ID cell becomes its location code, replacing whatever the name
                    // loop put in sys_loc_code.
                    dr[COLUMN_SYS_LOC_CODE] = fields[names.IndexOf("ID")].Trim();
                    if (table.Columns.Contains(COLUMN_MODEL_SERIAL))
                    {
                        dr[COLUMN_MODEL_SERIAL] = modelSerial;
                    }
                    if (!string.IsNullOrEmpty(taskCode) && table.Columns.Contains(COLUMN_TASK_CODE))
                    {
                        dr[COLUMN_TASK_CODE] = taskCode;
                    }
                    table.Rows.Add(dr);
                }
                // Set only after every reading was added; if an exception occurs, rows already
                // added and any unit flags already set stay as they are.
                result.ImportResult = true;
            }
            catch (System.Exception)
            {
                result.ImportResult = false;
            }

            return result;
        }

        /// <summary>
        /// Estimates the value at a given time by straight-line interpolation between the two rows
        /// closest to it, skipping rows with a null datum_value. A single such row gives its value;
        /// none throws. Rows with the same time give a zero divisor.
        /// </summary>
        public static Nullable<float> InterpolatedValue(DataRow[] rows, DateTime time)
        {
            List<ValueData> rowSamples = new List<ValueData>();

            foreach (DataRow row in rows)
            {
                // Rows without a value take no part; rows with a value must hold a DateTime in
                // datum_utc_dt or the cast throws.
                if (!row.IsNull("datum_value"))
                {
                    ValueData vd = new ValueData();
                    vd.time = ((DateTime)row["datum_utc_dt"]);
                    TimeSpan ts = (time - vd.time);
                    // Nearness is judged on the whole distance in minutes.
                    if (ts.TotalMinutes < 0)
                        vd.timeSpan = ts.TotalMinutes * -1;
                    else
                        vd.timeSpan = ts.TotalMinutes;
                    vd.value = Convert.ToSingle(row["datum_value"]);
                    rowSamples.Add(vd);
                }
            }

            // With one usable row its value is returned directly; with none, First below throws.
            if (rowSamples.Count == 1)
                return rowSamples[0].value;
            // The two nearest rows may both lie before time or both after it; the formula then
            // extends their line beyond them. OrderBy is stable, so ties keep their input order.
            ValueData x1 = rowSamples.OrderBy(x => x.timeSpan).First();
            ValueData x2 = rowSamples.OrderBy(x => x.timeSpan).Skip(1).First();

            // The division by the minutes between the two gives the slope. For example, values
            // 10 and 16, 6 minutes apart, at 2 minutes past x1 give 10 + 1 × 2 = 12.
            return (float)(x1.value + (((x2.value - x1.value) / (x2.time - x1.time).TotalMinutes) * (time - x1.time).TotalMinutes));
        }

        /// <summary>
        /// One usable row: its value, its time, and its absolute distance in minutes from the
        /// target time, which is used only for ordering.
        /// </summary>
        private struct ValueData
        {
            public float value;
            public DateTime time;
            public double timeSpan;
        };

        /// <summary>
        /// Field positions returned by ProcessSolinstloggerHeader: the date and time fields, and
        /// the field index of each channel in table column order starting at 1. Date and Time
        /// default to 0 when no DATE line is found.
        /// </summary>
        private struct HeaderDetails
        {
            public int Date;
            public int Time;
            public List<int> columns;
        }


    }
}
