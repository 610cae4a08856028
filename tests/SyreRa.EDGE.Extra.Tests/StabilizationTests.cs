/*
 * Exercises CustomHandler's purge-stability rules on a small in-memory EDD. Efd builds one well,
 * W1, with one purge row and an action level; each test adds its own parameter rows. AddReadings
 * appends timed readings, and Flagged reads the quality-assurance error the rules set on a
 * reading's result_value. ApplyStabilization checks one new reading and returns the rows it
 * changed, while RereshStabilization rechecks a whole location. Both write or clear the met text
 * on the purge row.
 */
using System;
using System.Data;
using System.Linq;
using NUnit.Framework;
using SyreRa.EDGE.Extra.CusomHandler;
using SyreRa.EDP;

namespace SyreRa.EDGE.Extra.Tests
{
	[TestFixture]
	public class StabilizationTests
	{
		/// <summary>
		/// This is the expected well_stability_met text, with the criteria name passed to the
		/// handler filling {0}.
		/// </summary>
		private const string Met = "Stability {0} criteria has been met.";
		private EddCustomHandler _handler = new EddCustomHandler();

		[SetUp]
		public void Culture()
		{
			// Pins the thread culture before every test, so any culture-dependent handling of the
			// decimal strings sees '.' as the separator.
			System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture;
		}

		/// <summary>
		/// The location's alert_purge_criteria and the purge action level's description both carry
		/// LOW. The purge row's well_stability_met starts null, and the parameter table starts
		/// empty.
		/// </summary>
		private static EddFormatDefinition Efd(string actionLevelCode, string customField5 = null)
		{
			var efd = new EddFormatDefinition();
			var location = efd.Tables.Add("Location_v1");
			location.Columns.Add("sys_loc_code"); location.Columns.Add("alert_purge_criteria");
			location.Rows.Add("W1", "LOW");
			var results = efd.Tables.Add("FieldResults_v1");
			results.Columns.Add("sys_loc_code"); results.Columns.Add("sys_sample_code"); results.Columns.Add("cas_rn"); results.Columns.Add("result_value");
			results.Columns.Add("result_date", typeof(DateTime));
			var purge = efd.Tables.Add("WaterLevel_Purge");
			purge.Columns.Add("sys_loc_code"); purge.Columns.Add("sys_sample_code"); purge.Columns.Add("well_stability_met"); purge.Columns.Add("purge_vol_calc"); purge.Columns.Add("overall_flow_rate");
			purge.Rows.Add("W1", "S1", null, "10", "0.4");
			var level = efd.package.Tables.Add("dt_action_level");
			level.Columns.Add("action_level_type"); level.Columns.Add("action_level_desc"); level.Columns.Add("action_level_code"); level.Columns.Add("custom_field_5");
			level.Rows.Add("purge", "Low flow {LOW}", actionLevelCode, customField5);
			var parameter = efd.package.Tables.Add("dt_action_level_parameter");
			parameter.Columns.Add("param_code"); parameter.Columns.Add("action_level_code"); parameter.Columns.Add("action_level"); parameter.Columns.Add("action_level_note"); parameter.Columns.Add("action_level_min_note"); parameter.Columns.Add("action_level_min");
			return efd;
		}

		/// <summary>
		/// Readings are one minute apart, starting at 10:firstMinute on a single day, so '7.60'
		/// with firstMinute 4 lands right after a four-reading series at minutes 0 to 3.
		/// </summary>
		private static DataRow[] AddReadings(EddFormatDefinition efd, string casRn, string readings, int firstMinute = 0)
		{
			return readings.Split(',').Select((v, i) => efd.Tables["FieldResults_v1"].Rows.Add("W1", "S1", casRn, v, new DateTime(2020, 1, 2, 10, firstMinute + i, 0))).ToArray();
		}

		private static bool Flagged(DataRow row)
		{
			// True when the column error on result_value includes QUALITY_ASSURANCE_CHECK.
			return new EddError(row.GetColumnError("result_value")).Check(EddErrors.QUALITY_ASSURANCE_CHECK);
		}

		[Test]
		public void RefreshThenNewReadingSetsAndClearsStability()
		{
			var efd = Efd("AL1");
			efd.package.Tables["dt_action_level_parameter"].Rows.Add("PH", "AL1", "0.1", "+-", null);
			efd.package.Tables["dt_action_level_parameter"].Rows.Add("TURB", "AL1", "10", "<=", null);
			DataRow ph = AddReadings(efd, "PH", "7.00,7.05,7.10,7.15").Last();
			DataRow turb = AddReadings(efd, "TURB", "5,6,4,3").Last();
			efd.AcceptChanges();

			// With checkAllResultRows true, the refresh flags the newest PH and TURB readings and
			// fills in the met text.
			CustomHandler.RereshStabilization(_handler, efd, null, "W1", "primary", true);
			Assert.IsTrue(Flagged(ph) && Flagged(turb));
			Assert.AreEqual(string.Format(Met, "primary"), efd.Tables["WaterLevel_Purge"].Rows[0]["well_stability_met"]);

			// 7.60 follows 7.15, a jump of 0.45 against a 0.1 band, so the PH series no longer
			// holds. Both PH rows come back as changed and are cleared, TURB keeps its flag, and
			// the met text becomes empty.
			DataRow newPh = AddReadings(efd, "PH", "7.60", 4)[0];
			var changed = CustomHandler.ApplyStabilization(_handler, newPh, efd, "primary", null);
			CollectionAssert.AreEqual(new[] { ph, newPh }, changed);
			Assert.IsFalse(Flagged(ph) || Flagged(newPh));
			Assert.IsTrue(Flagged(turb));
			Assert.AreEqual("", efd.Tables["WaterLevel_Purge"].Rows[0]["well_stability_met"]);
		}

		/// <summary>
		/// Each case pairs a rule note and a limit with a set of readings. Several cases reuse the
		/// same readings with one limit that passes and one that fails. For example, readings
		/// rising 0.5 a step meet '&lt;' 1 but not '&lt;' 0.5. Likewise, three readings are too few
		/// for '+-' 0.1, where four pass.
		/// </summary>
		[TestCase("+-", "0.1", "7.00,7.05,7.10,7.15", true)]
		[TestCase("+-", "0.1", "7.0,7.3,7.35,7.4", false)]
		[TestCase("+-", "0.1", "7.00,7.05,7.10", false)]
		[TestCase("+-%", "10", "7.00,7.05,7.10,7.15", true)]
		[TestCase("<", "1", "10,10.5,11,11.5", true)]
		[TestCase("<", "0.5", "10,10.5,11,11.5", false)]
		[TestCase("<=", "12", "10,10.5,11,11.5", true)]
		[TestCase("<=", "11", "10,10.5,11,11.5", false)]
		[TestCase("%highlow", "10", "10,10.5,11,11.5", true)]
		[TestCase("<last", "11", "10,10.5,11,11.5", false)]
		[TestCase("<last", "12", "10,10.5,11,11.5", true)]
		[TestCase("drophighlow", "0.1", "10,10.5,11,11.5", false)]
		[TestCase("drophighlow", "0.1", "11.5,11,10.5,10", true)]
		[TestCase("+-highlow", "1", "10,10.5,11,11.5", true)]
		[TestCase("<overall", "0.5", "10,10.5,11,11.5", true)]
		[TestCase("<overall", "0.3", "10,10.5,11,11.5", false)]
		[TestCase("v", "1", "10,10.5,11,11.5", true)]
		[TestCase("v", "1.2", "10,10.5,11,11.5", false)]
		public void RuleSetsOrClearsError(string note, string limit, string readings, bool expected)
		{
			var efd = Efd("AL1");
			efd.package.Tables["dt_action_level_parameter"].Rows.Add("PH", "AL1", limit, note, null);
			DataRow newest = AddReadings(efd, "PH", readings).Last();

			CustomHandler.ApplyStabilization(_handler, newest, efd, "primary", null);

			Assert.AreEqual(expected, Flagged(newest));
			Assert.AreEqual(expected ? string.Format(Met, "primary") : "", efd.Tables["WaterLevel_Purge"].Rows[0]["well_stability_met"]);
		}

		/// <summary>
		/// The action_level_min_note rule and its action_level_min limit are given alongside the
		/// main note, and the newest reading must still be flagged.
		/// </summary>
		[TestCase("+-%", "1", "+-", "0.1", "7.00,7.05,7.10,7.15")]
		[TestCase("<overall", "0.5", ">overall", "0.3", "10,10.5,11,11.5")]
		public void MinNoteRuleTakesLimitFromActionLevelMin(string note, string limit, string minNote, string min, string readings)
		{
			var efd = Efd("AL1");
			efd.package.Tables["dt_action_level_parameter"].Rows.Add("PH", "AL1", limit, note, minNote, min);
			DataRow newest = AddReadings(efd, "PH", readings).Last();

			CustomHandler.ApplyStabilization(_handler, newest, efd, "primary", null);

			Assert.IsTrue(Flagged(newest));
		}

		[TestCase(true, false)]
		[TestCase(false, true)]
		public void RefreshClearsOlderReadingsOnlyWhenAsked(bool checkAllResultRows, bool olderKeepsError)
		{
			var efd = Efd("AL1");
			efd.package.Tables["dt_action_level_parameter"].Rows.Add("PH", "AL1", "12", "<=", null);
			DataRow[] rows = AddReadings(efd, "PH", "10,10.5,11,11.5");
			// The oldest reading carries a stale error before the refresh, and only
			// checkAllResultRows true clears it.
			_handler.AddError(rows[0], rows[0].Table.Columns["result_value"], EddErrors.QUALITY_ASSURANCE_CHECK);
			efd.AcceptChanges();

			CustomHandler.RereshStabilization(_handler, efd, null, "W1", "primary", checkAllResultRows);

			Assert.IsTrue(Flagged(rows[3]));
			Assert.AreEqual(olderKeepsError, Flagged(rows[0]));
		}

		/// <summary>
		/// Secondary mode only finds an action level coded AL1_secondary; with plain AL1 nothing
		/// changes and the met text stays empty. In the passing case, two rows are reported as
		/// changed.
		/// </summary>
		[TestCase("AL1_secondary", "secondary", true)]
		[TestCase("AL1", "secondary", false)]
		public void SecondaryCriteriaNeedsSecondaryActionLevel(string code, string mode, bool expected)
		{
			var efd = Efd(code);
			efd.package.Tables["dt_action_level_parameter"].Rows.Add("PH", code, "12", "<=", null);
			DataRow newest = AddReadings(efd, "PH", "10,10.5,11,11.5").Last();

			Assert.AreEqual(expected ? 2 : 0, CustomHandler.ApplyStabilization(_handler, newest, efd, mode, null).Count);
			Assert.AreEqual(expected ? string.Format(Met, mode) : "", efd.Tables["WaterLevel_Purge"].Rows[0]["well_stability_met"].ToString());
		}
	}
}
