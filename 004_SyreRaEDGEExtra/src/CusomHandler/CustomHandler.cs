/*
 * Evaluates well-purge stabilization for field readings and records the outcome as a
 * QUALITY_ASSURANCE_CHECK flag on reading rows and as text in WaterLevel_Purge.
 * RereshStabilization walks a location's readings newest first and calls ApplyStabilization once
 * per sample and parameter. ApplyStabilization finds the purge action level from the location's
 * alert_purge_criteria and then the parameter's limit and rule note. It tries
 * VariableActionLevelChecks before StandardActionLevelChecks and sets or clears the flag on the
 * newest reading. When the flag is set, StabilizationCriteraMet writes well_stability_met only if
 * every parameter of that action level carries the flag; SPMDateCheck is a separate check of a
 * sample date against its SPM task window.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SyreRa.EDP;
using System.Data;


namespace SyreRa.EDGE.Extra.CusomHandler
{
    /// <summary>
    /// Every member is static, and tableCheck is the only shared state, so all callers share its
    /// cached answer whatever format definition they pass.
    /// </summary>
    public class CustomHandler
    {

        /// <summary>
        /// Package table holding each parameter's limit (action_level), rule note, optional second
        /// limit (action_level_min) and its note, matched to a purge level through
        /// action_level_code.
        /// </summary>
        private const string TABLE_ACTION_LEVEL_PARAMETER = "dt_action_level_parameter";

        /// <summary>
        /// Location_v1 supplies each location's alert_purge_criteria; FieldResults_v1 holds the
        /// readings, matched here by cas_rn, sys_loc_code and sys_sample_code and ordered by
        /// result_date.
        /// </summary>
        private const string TABLE_LOCATION = "Location_v1";
        private const string TABLE_FIELD_RESULTS = "FieldResults_v1";

        private const string COLUMN_ALERT_PURGE_CRITERIA = "alert_purge_criteria";

        /// <summary>
        /// Null until the first ApplyStabilization call; after that it holds whether the parameter
        /// table exists and has rows, and later calls reuse that answer without checking again.
        /// </summary>
        private static bool? tableCheck;

        /// <summary>
        /// Percent difference relative to the mean of the two values: with 7.0 and 7.2, 0.2 / 7.1 *
        /// 100 gives about 2.82. If both values are zero the result is NaN, so any comparison made
        /// with it is false.
        /// </summary>
        private static double PercentDiff(double minValue, double maxValue)
        {
            double num = Math.Abs(maxValue - minValue);
            double den = Math.Abs(maxValue + minValue) / 2;

            double percentage = num / den * 100;

            return percentage;
        }

        /// <summary>
        /// Returns false unless more than two values are supplied. Modes 0, 1 and 2 replace each value
        /// with the step to the next value, so values[0..2] become the three successive
        /// differences. Example: 7.0, 7.1, 7.3, 7.2 become 0.1, 0.2, 0.1 in the first three slots.
        /// This is done on a copy; the caller's list stays as it was.
        /// </summary>
        private static bool GetVariance(System.Collections.Generic.List<double> values, double actionlevel, int percent)
        {
            bool errorStatus = false;
            values = new System.Collections.Generic.List<double>(values);
            if (values.Count() > 2)
            {
                if (percent == 0 || percent == 1 || percent == 2)
                {
                    // Each pass writes the step from slot i-1 to slot i into slot i-1, so the last
                    // slot keeps its raw reading; with exactly three values, values[2] is still a
                    // reading rather than a difference.
                    for (int i = 0; i < values.Count(); i++)
                    {
                        if (i > 0)
                        {
                            values[i - 1] = Math.Abs(values[i] - values[i - 1]);
                        }
                    }

                    if (percent == 1)
                    {
                        // Differences are scaled by 100 before the comparison: a step of 0.1
                        // counts as 10, so an action level of 10 still qualifies but 9 does not.
                        errorStatus = (actionlevel >= (values[0] * 100) && actionlevel >= (values[1] * 100) && (actionlevel >= values[2] * 100));
                    }
                    else if (percent == 2)
                    {
                        // Same test as mode 0 but strict, so a step exactly equal to the limit
                        // fails.
                        errorStatus = (actionlevel > values[0] && actionlevel > values[1] && (actionlevel > values[2]));
                    }
                    else
                    {
                        // Mode 0: every one of the three steps must be at most the limit, equality
                        // included.
                        errorStatus = (actionlevel >= values[0] && actionlevel >= values[1] && (actionlevel >= values[2]));
                    }
                }
                else
                {
                    // Mode 3 compares the first three raw readings, not their differences, against
                    // an inclusive limit.
                    errorStatus = (actionlevel >= values[0] && actionlevel >= values[1] && (actionlevel >= values[2]));
                }
            }
            return errorStatus;
        }

        private static bool IsActionLevel(EddFormatDefinition eddFormatDefinition, string sys_loc_code)
        {
            // True only when the location has a non-empty trimmed alert_purge_criteria; locations
            // without one are never evaluated.
            return !string.IsNullOrEmpty(GetAlertPurgevalue(eddFormatDefinition, sys_loc_code));
        }

        private static string GetAlertPurgevalue(EddFormatDefinition eddFormatDefinition, string sys_loc_code)
        {
            string alertcriteria = string.Empty;
            // Only the first matching location row is read; no row or a null criteria column
            // yields an empty string.
            DataRow[] rowLocation = eddFormatDefinition.Tables[TABLE_LOCATION].Select(string.Format("sys_loc_code='{0}'", EscapeFilterValue(sys_loc_code)));


            if (rowLocation.Length > 0 && !rowLocation[0].IsNull(COLUMN_ALERT_PURGE_CRITERIA))
            {
                alertcriteria = rowLocation[0][COLUMN_ALERT_PURGE_CRITERIA].ToString().Trim();
            }

            return alertcriteria;
        }

        private static string EscapeFilterValue(string value)
        {
            // Doubles single quotes so the value stays inside a quoted DataTable filter literal;
            // null is passed through unchanged.
            return value == null ? value : value.Replace("'", "''");
        }

        /// <summary>
        /// Result of the purge action-level lookup; both fields stay null when no action level
        /// matches, and CustomField5 also stays null when that column is null.
        /// </summary>
        private struct ActionLevelDetails
        {
            public string ActionLevelCode;
            public string CustomField5;
        }

        /// <summary>
        /// Builds the search text from the location criteria plus an optional facility suffix
        /// wrapped in braces, e.g. criteria "A" and facility "F1" give "{A-F1}", then looks for a
        /// dt_action_level row whose type contains "purge" and whose description contains that
        /// text.
        /// </summary>
        private static ActionLevelDetails GetPurgeActionlevel(EddFormatDefinition eddFormatDefinition, string sys_loc_code, string primaryorsecondary, string facilityCode = null)
        {
            ActionLevelDetails actionLevel = new ActionLevelDetails();

            string standardPurgingText = "purge";

            string purgingTxt = GetAlertPurgevalue(eddFormatDefinition, sys_loc_code);
            if (!string.IsNullOrEmpty(facilityCode))
            {
                purgingTxt = purgingTxt + "-" + facilityCode;
            }

            purgingTxt = "{" + purgingTxt + "}";

            DataRow[] rows = null;

            // Only the secondary lookup also requires action_level_code to contain the word passed
            // in; for any other value, the first purge row matching the description is used.
            if (primaryorsecondary.ToLower() == "secondary")
            {
                rows = eddFormatDefinition.package.Tables["dt_action_level"].Select(string.Format("action_level_type like '%{0}%' and action_level_desc like '%{1}%' and action_level_code like '%{2}%'", standardPurgingText, EscapeFilterValue(purgingTxt), EscapeFilterValue(primaryorsecondary)));

            }
            else
            {
                rows = eddFormatDefinition.package.Tables["dt_action_level"].Select(string.Format("action_level_type like '%{0}%' and action_level_desc like '%{1}%'", standardPurgingText, EscapeFilterValue(purgingTxt)));
            }

            if (rows != null && rows.Length > 0)
            {
                // Only the first matching row is used, with its code trimmed.
                actionLevel.ActionLevelCode = rows[0]["action_level_code"].ToString().Trim();

                if (!rows[0].IsNull("custom_field_5"))
                {
                    actionLevel.CustomField5 = rows[0]["custom_field_5"].ToString().Trim();
                }
            }

            return actionLevel;
        }

        /// <summary>
        /// Reads purge_vol_calc from the first WaterLevel_Purge row for the location and sample;
        /// returns null when there is no row, the value is null or it does not parse as a number.
        /// </summary>
        private static double? GetValueFromWLpurge(EddFormatDefinition eddFormatDefinition, string sys_loc_code, string sys_sample_code)
        {
            double purge_vol_calc = 0;
            DataRow[] rows = eddFormatDefinition.Tables["WaterLevel_Purge"].Select(string.Format("sys_loc_code='{0}' and sys_sample_code='{1}'", EscapeFilterValue(sys_loc_code), EscapeFilterValue(sys_sample_code)));

            if (rows.Length > 0 && !rows[0].IsNull("purge_vol_calc") && double.TryParse(rows[0]["purge_vol_calc"].ToString(), out purge_vol_calc))
            {
                return purge_vol_calc;
            }

            return null;
        }

        /// <summary>
        /// Same lookup as GetValueFromWLpurge, but reads the named column; any value that
        /// double.TryParse rejects gives null.
        /// </summary>
        private static double? GetValueFromWLpurgeGeneric(EddFormatDefinition eddFormatDefinition, string sys_loc_code, string sys_sample_code, string field)
        {
            double value = 0;
            DataRow[] rows = eddFormatDefinition.Tables["WaterLevel_Purge"].Select(string.Format("sys_loc_code='{0}' and sys_sample_code='{1}'", EscapeFilterValue(sys_loc_code), EscapeFilterValue(sys_sample_code)));

            if (rows.Length > 0 && !rows[0].IsNull(field) && double.TryParse(rows[0][field].ToString(), out value))
            {
                return value;
            }

            return null;
        }

        private static void UpdateOveralFlowRate(EddFormatDefinition eddFormatDefinition, string sys_loc_code, string sys_sample_code, double average, string unit)
        {
            DataRow[] rows = eddFormatDefinition.Tables["WaterLevel_Purge"].Select(string.Format("sys_loc_code='{0}' and sys_sample_code='{1}'", EscapeFilterValue(sys_loc_code), EscapeFilterValue(sys_sample_code)));

            if (rows.Length > 0)
            {
                // Stores text, not a number: the average is rounded to two places and followed by
                // a space and the unit, e.g. 0.456 with "L/min" becomes "0.46 L/min" in the
                // current culture's number format.
                rows[0]["overall_flow_rate"] = Math.Round(average, 2).ToString() + " " + unit;
            }
        }

        /// <summary>
        /// Returns whether changeRow sits in the window these rules inspect, and sets errorStatus
        /// only when a note form below matches and its readings all parse. resultRows arrive newest
        /// first, so index 0 is the latest reading.
        /// </summary>
        private static bool StandardActionLevelChecks(EddFormatDefinition eddFormatDefinition, DataRow[] resultRows, DataRow drActionLevelParam, DataRow changeRow, double actionLevel, string sys_sample_code, string sys_loc_code, out bool? errorStatus)
        {

            errorStatus = null;

            // True when changeRow is one of the three newest readings, which needs at least three
            // rows.
            bool isFourthRow = resultRows.Length > 2 && resultRows.Take(3).Contains(changeRow);

            // Also true when changeRow is the fourth newest reading, and only when four or more
            // rows exist; the four-reading rules below need that many.
            bool isFifthRow = (resultRows.Length > 3 && (isFourthRow || resultRows[3].Equals(changeRow)));

            bool isCriteriaRow = isFourthRow || isFifthRow;
            if (isFourthRow || isFifthRow)
            {
                // Note comparisons below are on the lowercased note; most rules require exact
                // equality, while the highlow rules use Contains.
                string notes = drActionLevelParam["action_level_note"].ToString().ToLower();

                // An empty min note selects the single-limit rules; otherwise the two-limit rules
                // apply.
                string minNotes = drActionLevelParam.IsNull("action_level_note") ? string.Empty : drActionLevelParam["action_level_min_note"].ToString().ToLower();
                double minNotesAsNumber = 0;

                List<double> values = new List<double>();

                if (string.IsNullOrEmpty(minNotes))
                {
                    // Four-reading rules, giving three successive differences: "+-" is mode 0,
                    // "+-%" is mode 1, "<" is mode 2, and "<=" (mode 3) compares the three newest
                    // raw readings.
                    if (isFifthRow)
                    {
                        if (notes == "+-")
                        {
                            if ((values = GetResultValues(resultRows, 4)) != null)
                            {
                                errorStatus = GetVariance(values, actionLevel, 0);
                            }

                        }
                        else if (notes == "+-%")
                        {
                            if ((values = GetResultValues(resultRows, 4)) != null)
                            {
                                errorStatus = GetVariance(values, actionLevel, 1);
                            }
                        }
                        else if (notes == "<=")
                        {
                            if ((values = GetResultValues(resultRows, 4)) != null)
                            {
                                errorStatus = GetVariance(values, actionLevel, 3);
                            }
                        }
                        else if (notes == "<")
                        {
                            if ((values = GetResultValues(resultRows, 4)) != null)
                            {
                                errorStatus = GetVariance(values, actionLevel, 2);
                            }
                        }
                    }
                    // Three-reading rules run after the block above; their note forms do not equal
                    // any of the four-reading ones, so a note matching none of them leaves
                    // errorStatus null.
                    if (notes.Contains("%highlow") && !notes.Contains("<"))
                    {
                        if ((values = GetResultValues(resultRows, 3)) != null)
                        {
                            // Example: readings 7.2, 7.1 and 7.0 give a percent difference of
                            // about 2.82, so a limit of 5 qualifies and a limit of 2 does not.
                            errorStatus = (Math.Abs(actionLevel) >= PercentDiff(values.Min(), values.Max()));

                        }

                    }
                    else if (notes == "<last")
                    {
                        if ((values = GetResultValues(resultRows, 3)) != null)
                        {
                            // Compares with the newest reading only, strictly: the limit's
                            // absolute value must exceed it.
                            errorStatus = (Math.Abs(actionLevel) > values.First());
                        }
                    }
                    else if (notes.Contains("drophighlow"))
                    {
                        if ((values = GetResultValues(resultRows, 3)) != null)
                        {
                            // isDrop is true when the oldest of the three readings is above the
                            // newest; either that or a range within the limit qualifies.
                            bool isDrop = values.Last() > values.First();
                            errorStatus = (isDrop) || Math.Abs(actionLevel) >= ReturnDouble(values.Max() - values.Min());
                        }
                    }
                    else if (notes == "+-highlow")
                    {
                        if ((values = GetResultValues(resultRows, 3)) != null)
                        {
                            values = GetResultValues(resultRows, 3);
                            // The range is rounded to five places so a step such as 7.3 minus 7.1
                            // compares as exactly 0.2 instead of carrying a tiny binary remainder.
                            errorStatus = (Math.Abs(actionLevel) >= ReturnDouble(values.Max() - values.Min()));
                        }
                    }
                }
                else if (double.TryParse(drActionLevelParam["action_level_min"].ToString(), out minNotesAsNumber))
                {
                    // Reached only when action_level_min parses; its value becomes the second
                    // limit, and if it does not parse errorStatus stays null.
                    if (isFifthRow)
                    {
                        if (notes == "+-%" && minNotes == "+-")
                        {
                            if ((values = GetResultValues(resultRows, 4)) != null)
                            {
                                // Either limit is enough to qualify. Each call works on its own
                                // copy, so the second one still sees the readings.
                                errorStatus = GetVariance(values, actionLevel, 1) || GetVariance(values, minNotesAsNumber, 0);
                            }
                        }
                        else if (notes == "+-" && minNotes == "+-%")
                        {

                            if ((values = GetResultValues(resultRows, 4)) != null)
                            {
                                errorStatus = GetVariance(values, actionLevel, 0) || GetVariance(values, minNotesAsNumber, 1);
                            }
                        }
                        else if (notes == "<" && minNotes == "+-%")
                        {
                            if ((values = GetResultValues(resultRows, 4)) != null)
                            {
                                errorStatus = GetVariance(values, actionLevel, 2) || GetVariance(values, minNotesAsNumber, 1);
                            }
                        }
                        else if (notes == "+-%" && minNotes == "<")
                        {
                            if ((values = GetResultValues(resultRows, 4)) != null)
                            {
                                errorStatus = GetVariance(values, actionLevel, 1) || GetVariance(values, minNotesAsNumber, 2);
                            }
                        }
                    }
                    // Qualifies when either the percent spread is within action_level or the
                    // absolute range is within action_level_min.
                    if (notes.Contains("%highlow") && !notes.Contains("<") && minNotes.Contains("+-highlow"))
                    {
                        if ((values = GetResultValues(resultRows, 3)) != null)
                        {
                            errorStatus = (Math.Abs(actionLevel) >= PercentDiff(values.Min(), values.Max()) || (Math.Abs(minNotesAsNumber) >= ReturnDouble(values.Max() - values.Min())));
                        }
                    }
                }
            }

            // The window flag is returned even when no rule matched, so the caller can still clear
            // an old flag.
            return isCriteriaRow;
        }

        /// <summary>
        /// Rules whose window size comes from the action level's custom_field_5. Returns whether
        /// changeRow falls in that window and sets errorStatus only for the "&lt;overall" and "v"
        /// note forms; otherwise errorStatus stays null so ApplyStabilization falls back to
        /// StandardActionLevelChecks.
        /// </summary>
        private static bool VariableActionLevelChecks(EddFormatDefinition eddFormatDefinition, DataRow[] resultRows, DataRow drActionLevelParam, DataRow changeRow, double actionLevel, string sys_sample_code, string sys_loc_code, string customField5, out bool? errorStatus)
        {

            errorStatus = null;
            int rows = 3;

            // Window size defaults to three when custom_field_5 is empty or not an integer.
            if (string.IsNullOrEmpty(customField5) || !int.TryParse(customField5, out rows))
            {
                rows = 3;
            }

            // A zero or negative size never matches, because Take then yields no rows.
            bool isRow = resultRows.Length >= rows && resultRows.Take(rows).Contains(changeRow);

            if (isRow)
            {
                List<double> values = GetResultValues(resultRows, rows);
                if (values != null)
                {
                    // Newest reading, since resultRows are sorted by result_date descending.
                    double first = values.First();

                    string notes = drActionLevelParam["action_level_note"].ToString().ToLower();

                    string minNotes = drActionLevelParam.IsNull("action_level_note") ? string.Empty : drActionLevelParam["action_level_min_note"].ToString().ToLower();
                    double minNotesAsNumber = 0;

                    if (string.IsNullOrEmpty(minNotes))
                    {
                        if (notes.Contains("<overall"))
                        {
                            double? overallFlow = GetValueFromWLpurgeGeneric(eddFormatDefinition, sys_loc_code, sys_sample_code, "overall_flow_rate");
                            // Qualifies when the overall flow rate parses and lies strictly below
                            // the limit's absolute value; if it does not parse, the result is
                            // false rather than null.
                            errorStatus = (overallFlow.HasValue && Math.Abs(actionLevel) > overallFlow);
                        }
                        else if (notes == "v")
                        {
                            double? purgeVol = GetValueFromWLpurge(eddFormatDefinition, sys_loc_code, sys_sample_code);
                            if (purgeVol.HasValue)
                            {
                                // Newest reading divided by purge volume; a zero volume gives an
                                // infinity or NaN instead of an exception, so a positive reading
                                // then qualifies and a zero reading does not.
                                errorStatus = ((first / purgeVol.Value) > (Math.Abs(actionLevel)));
                            }
                        }

                    }
                    else if (double.TryParse(drActionLevelParam["action_level_min"].ToString(), out minNotesAsNumber))
                    {
                        if (notes.Contains("<overall") && minNotes.Contains(">overall"))
                        {
                            double? overallFlow = GetValueFromWLpurgeGeneric(eddFormatDefinition, sys_loc_code, sys_sample_code, "overall_flow_rate");
                            // Two-limit form: the overall flow rate must lie strictly between the
                            // absolute values of the minimum and the action level.
                            errorStatus = (overallFlow.HasValue && overallFlow < Math.Abs(actionLevel) && overallFlow > Math.Abs(minNotesAsNumber));
                        }
                        else if (notes == "v")
                        {
                            double? purgeVol = GetValueFromWLpurge(eddFormatDefinition, sys_loc_code, sys_sample_code);
                            if (purgeVol.HasValue)
                            {
                                errorStatus = (first / purgeVol.Value) > Math.Abs(actionLevel);

                            }
                        }

                    }
                }
            }

            return isRow;
        }

        /// <summary>
        /// Parses result_value from the first total rows in order; a null or unparseable value
        /// anywhere returns null for the whole list, and fewer rows than total give a shorter list.
        /// </summary>
        private static List<double> GetResultValues(DataRow[] resultRows, int total)
        {
            List<double> values = new List<double>();

            // Clamps the count so fewer rows than requested do not index past the end.
            int total2 = total > resultRows.Count() ? resultRows.Count() : total;
            double value = 0;
            for (int i = 0; i < total2; i++)
            {
                if (resultRows[i].IsNull("result_value") || !double.TryParse(resultRows[i]["result_value"].ToString(), out value))
                {
                    values = null;
                    break;
                }

                values.Add(value);
            }

            return values;
        }

        /// <summary>
        /// Absolute value rounded to five decimal places, used for range comparisons.
        /// </summary>
        private static double ReturnDouble(double d)
        {
            return Math.Round(Math.Abs(d), 5);
        }

        /// <summary>
        /// Re-evaluates every sample and parameter at a location. The first row seen for each
        /// sample and cas_rn pair is its newest reading; it is cleared and re-evaluated, while
        /// older readings are only cleared when checkAllResultRows is set.
        /// </summary>
        public static void RereshStabilization(EddCustomHandler handler, EddFormatDefinition eddFormatDefinition, string facilityCode, string sys_loc_code, string primaryOrSecondary, bool checkAllResultRows)
        {
            List<string> codes = new List<string>();
            // Newest first, so the first row of each pair in the loop is its latest reading.
            DataRow[] changeRows = eddFormatDefinition.Tables[TABLE_FIELD_RESULTS].Select(string.Format("sys_loc_code='{0}' ", EscapeFilterValue(sys_loc_code)), "result_date DESC");
            string code = string.Empty;

            foreach (DataRow changedRow in changeRows)
            {
                //loop through rows check if in code list if not add apply stabilization. If is then clear the error If true.
                if (!changedRow.IsNull("cas_rn") && !changedRow.IsNull("sys_sample_code"))
                {
                    // Pair key of sample code and cas_rn joined by an underscore; rows missing
                    // either column are skipped entirely.
                    code = changedRow["sys_sample_code"].ToString() + "_" + changedRow["cas_rn"].ToString();

                    if (!codes.Contains(code))
                    {
                        // The flag is removed before re-evaluation so a reading that no longer
                        // qualifies does not keep a stale flag.
                        handler.RemoveError(changedRow, changedRow.Table.Columns["result_value"], EddErrors.QUALITY_ASSURANCE_CHECK);
                        codes.Add(code);
                        ApplyStabilization(handler, changedRow, eddFormatDefinition, primaryOrSecondary, facilityCode);
                    }
                    else if (checkAllResultRows)
                    {
                        handler.RemoveError(changedRow, changedRow.Table.Columns["result_value"], EddErrors.QUALITY_ASSURANCE_CHECK);
                    }
                }
            }
        }

        /// <summary>
        /// Evaluates one reading's parameter and returns the result rows whose flag was changed.
        /// Any exception empties that list, but flags and purge text already changed are not
        /// undone.
        /// </summary>
        public static List<DataRow> ApplyStabilization(EddCustomHandler handler, DataRow changeRow, EddFormatDefinition eddFormatDefinition, string primaryOrSecondary, string facilityCode)
        {
            System.Collections.Generic.List<DataRow> rowList = new System.Collections.Generic.List<DataRow>();

            try
            {
                // The parameter table check is made once per process, on the first definition
                // passed in.
                if (!tableCheck.HasValue)
                {
                    tableCheck = eddFormatDefinition.package.Tables.Contains(TABLE_ACTION_LEVEL_PARAMETER) && eddFormatDefinition.package.Tables[TABLE_ACTION_LEVEL_PARAMETER].Rows.Count > 0;
                }

                if (tableCheck.HasValue && tableCheck.Value)
                {
                    string sys_loc_code = changeRow["sys_loc_code"].ToString().Trim();

                    ActionLevelDetails actionLevelDetails = GetPurgeActionlevel(eddFormatDefinition, sys_loc_code, primaryOrSecondary, facilityCode);

                    // Runs only when the reading has a cas_rn, the location has alert purge
                    // criteria and a purge action level code was found.
                    if (!changeRow.IsNull("cas_rn") && IsActionLevel(eddFormatDefinition, sys_loc_code) && !string.IsNullOrEmpty(actionLevelDetails.ActionLevelCode))
                    {
                        string param_code = changeRow["cas_rn"].ToString().Trim();
                        string sys_sample_code = changeRow["sys_sample_code"].ToString().Trim();

                        // Chooses the parameter's row for this purge action level; quotes are
                        // doubled here as in EscapeFilterValue.
                        string actionLevelRule = string.Format("param_code='{0}' and action_level_code='{1}' and (action_level is not null or action_level_note is not null)  ", param_code.Replace("'", "''"), actionLevelDetails.ActionLevelCode.Replace("'", "''"));

                        DataRow[] rows = eddFormatDefinition.package.Tables[TABLE_ACTION_LEVEL_PARAMETER].Select(actionLevelRule);

                        if (rows.Length > 0)
                        {
                            DataRow drActionLevelParam = rows[0];
                            double actionLevelValue = -1;

                            // Both a numeric limit and a rule note are needed; a row carrying only
                            // a note is selected above but skipped here.
                            if (!drActionLevelParam.IsNull("action_level") && !drActionLevelParam.IsNull("action_level_note") && double.TryParse(drActionLevelParam["action_level"].ToString(), out actionLevelValue))
                            {

                                // All readings of this parameter for the same location and sample,
                                // newest first; the rule helpers depend on this order.
                                DataRow[] resultRows = eddFormatDefinition.Tables[TABLE_FIELD_RESULTS].Select(string.Format("cas_rn ='{0}' and sys_loc_code='{1}' and   sys_sample_code='{2}' ", EscapeFilterValue(param_code), EscapeFilterValue(sys_loc_code), EscapeFilterValue(sys_sample_code)), "result_date DESC");


                                bool? errorStatus = null;
                                bool isRow = false;

                                // Variable rules go first; when they set no status, the standard
                                // rules run and their window flag replaces isRow.
                                isRow = VariableActionLevelChecks(eddFormatDefinition, resultRows, drActionLevelParam, changeRow, actionLevelValue, sys_sample_code, sys_loc_code, actionLevelDetails.CustomField5, out errorStatus);
                                if (!errorStatus.HasValue)
                                {
                                    isRow = StandardActionLevelChecks(eddFormatDefinition, resultRows, drActionLevelParam, changeRow, actionLevelValue, sys_sample_code, sys_loc_code, out errorStatus);
                                }


                                if (isRow)
                                {
                                    if (handler != null)
                                    {
                                        // When a newly added reading becomes the newest, the flag
                                        // on the previous newest reading is cleared and that row
                                        // is reported as changed.
                                        if (changeRow.RowState == DataRowState.Added && changeRow == resultRows[0] && resultRows.Length > 1)
                                        {
                                            handler.RemoveError(resultRows[1], resultRows[1].Table.Columns["result_value"], EddErrors.QUALITY_ASSURANCE_CHECK);
                                            rowList.Add(resultRows[1]);
                                        }
                                        // The flag always goes on the newest reading,
                                        // resultRows[0], even when changeRow is an older one.
                                        if (errorStatus.HasValue && errorStatus.Value)
                                        {
                                            handler.AddError(resultRows[0], resultRows[0].Table.Columns["result_value"], EddErrors.QUALITY_ASSURANCE_CHECK);
                                        }
                                        else
                                        {
                                            handler.RemoveError(resultRows[0], resultRows[0].Table.Columns["result_value"], EddErrors.QUALITY_ASSURANCE_CHECK);

                                        }
                                        rowList.Add(resultRows[0]);
                                    }

                                    // Runs whether or not a handler was given, so
                                    // well_stability_met is updated even without one.
                                    if (errorStatus.HasValue && errorStatus.Value)
                                    {
                                        StabilizationCriteraMet(eddFormatDefinition, sys_loc_code, sys_sample_code, actionLevelDetails.ActionLevelCode, primaryOrSecondary);
                                    }
                                    else
                                    {
                                        ClearStabilizationCriteraMet(eddFormatDefinition, sys_loc_code, sys_sample_code);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                // The empty list signals to the caller that no row changes are reported for this
                // call.
                rowList.Clear();
            }

            return rowList;
        }

        /// <summary>
        /// Writes well_stability_met only when every parameter of the action level has the flag on
        /// its newest reading. If no parameter row matches, the purge row is left untouched; when
        /// handler is null, the current parameter counts only if it already carried the flag.
        /// </summary>
        private static void StabilizationCriteraMet(EddFormatDefinition eddFormatDefinition, string sys_loc_code, string sys_sample_code, string actionlevelcode, string primaryOrSecondary)
        {
            bool pass = false;

            string actionLevelRule = string.Format("action_level_code='{0}' and (action_level is not null or action_level_note is not null)  ", actionlevelcode.Replace("'", "''"));

            DataRow[] rows = eddFormatDefinition.package.Tables[TABLE_ACTION_LEVEL_PARAMETER].Select(actionLevelRule);

            if (rows.Length > 0)
            {
                string param_code = string.Empty;
                string errorMsg = string.Empty;
                foreach (DataRow row in rows)
                {
                    if (!row.IsNull("param_code"))
                    {
                        bool isPass = false;
                        param_code = row["param_code"].ToString();

                        DataRow[] resultRows = eddFormatDefinition.Tables[TABLE_FIELD_RESULTS].Select(string.Format("cas_rn ='{0}' and sys_loc_code='{1}' and   sys_sample_code='{2}' ", EscapeFilterValue(param_code), EscapeFilterValue(sys_loc_code), EscapeFilterValue(sys_sample_code)), "result_date DESC");

                        if (resultRows.Length > 0)
                        {
                            // Reads the newest reading's column error text; a parameter with no
                            // readings fails the check.
                            errorMsg = resultRows[0].GetColumnError("result_value");

                            if (!string.IsNullOrEmpty(errorMsg) && new EddError(errorMsg).Check(EddErrors.QUALITY_ASSURANCE_CHECK))
                            {
                                isPass = true;
                            }
                        }

                        // The first failing parameter stops the loop, and pass keeps the last
                        // parameter's outcome; rows without param_code are skipped, so if none has
                        // one, pass stays false.
                        pass = isPass;
                        if (!pass)
                        {
                            break;
                        }
                    }
                }

                // Only the first purge row for the location and sample is updated.
                DataRow[] wrows = eddFormatDefinition.Tables["WaterLevel_Purge"].Select(string.Format("sys_loc_code='{0}' and sys_sample_code='{1}' ", EscapeFilterValue(sys_loc_code), EscapeFilterValue(sys_sample_code)));

                if (wrows.Length > 0)
                {
                    if (pass == true)
                    {
                        // The text includes the word passed in, e.g. "Stability secondary criteria
                        // has been met."
                        wrows[0]["well_stability_met"] = "Stability " + primaryOrSecondary + " criteria has been met.";
                    }
                    else
                    {
                        wrows[0]["well_stability_met"] = String.Empty;
                    }
                }
            }

        }

        /// <summary>
        /// The sample date must fall, by day, within the start and end dates of the SPM task
        /// (TaskSPM_v1, keyed by scheduled_task_code) of the sample's task_code. A sample without a
        /// readable date or SPM task passes, and a missing task date leaves that side open.
        /// </summary>
        public static bool SPMDateCheck(EddFormatDefinition eddFormatDefinition, DataRow dataRow)
        {
            DateTime sampleDate, startDate, endDate;
            // Missing task table, missing task_code column or an unparseable sample date all pass
            // the check; parsing uses the current culture.
            if (!eddFormatDefinition.Tables.Contains("TaskSPM_v1") || !dataRow.Table.Columns.Contains("task_code") || !DateTime.TryParse(dataRow["sample_date"].ToString(), out sampleDate))
            {
                return true;
            }

            // Only the first matching task row is used.
            DataRow[] taskRows = eddFormatDefinition.Tables["TaskSPM_v1"].Select(string.Format("scheduled_task_code = '{0}'", EscapeFilterValue(dataRow["task_code"].ToString())));
            if (taskRows.Length == 0)
            {
                return true;
            }

            // Compares dates by day only, so a sample taken late on the end day still passes.
            return (!DateTime.TryParse(taskRows[0]["start_date"].ToString(), out startDate) || sampleDate.Date >= startDate.Date)
                && (!DateTime.TryParse(taskRows[0]["end_date"].ToString(), out endDate) || sampleDate.Date <= endDate.Date);
        }

        /// <summary>
        /// Blanks well_stability_met on the first purge row for the location and sample, leaving
        /// other columns as they are.
        /// </summary>
        private static void ClearStabilizationCriteraMet(EddFormatDefinition eddFormatDefinition, string sys_loc_code, string sys_sample_code)
        {
            DataRow[] rows = eddFormatDefinition.Tables["WaterLevel_Purge"].Select(string.Format("sys_loc_code='{0}' and sys_sample_code='{1}' ", EscapeFilterValue(sys_loc_code), EscapeFilterValue(sys_sample_code)));

            if (rows.Length > 0)
            {
                rows[0]["well_stability_met"] = String.Empty;
            }
        }

    }
}
