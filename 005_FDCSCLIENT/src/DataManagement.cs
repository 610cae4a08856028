/*
 * Moves one record, identified by FDCS_ID, between category-specific SQL Server tables, and
 * reports whether a record exists in the table for a given category. Two families are handled: LM
 * tables for well categories 1 to 5 and RF tables for categories 1 to 4. Some categories share one
 * table (LM 3 and 4, RF 2 and 3). Each move copies the header row and its field-data rows into the
 * target tables and then deletes them from the source, all in one transaction. Every method opens
 * and closes its own connection from the FDCS_EXPRESS setting and rethrows failures as a plain
 * Exception carrying only the original message. The existence checks look in the same table that
 * each category maps to in the moves.
 */
namespace FDCS_CLIENT
{
    using System;
    using System.Data;
    using System.Data.SqlClient;

    /// <summary>
    /// Static helpers only. The class holds no state, so calls share nothing but the database.
    /// </summary>
    internal class DataManagement
    {
        /// <summary>
        /// Chooses a branch by the (previous, current) pair. That branch copies the header row from
        /// the previous category's table into the current one, copies the field-data rows the same
        /// way, and then deletes both from the source. Category 1 maps to FDCS_LM_CAT_I, 2 to
        /// FDCS_LM_CAT_II, 3 and 4 to FDCS_LM_FIELD, and 5 to FDCS_LM_HIGH_VOLUME. Only a previous
        /// category of 1 or 2 has branches. Any other pair, such as 3 to 1 or 2 to 2, runs no
        /// statement and the empty transaction commits. For example, (1, 5) copies CAT_I rows into
        /// HIGH_VOLUME and deletes them from CAT_I.
        /// </summary>
        public static void LMMoveData(string FDCS_ID, int PrevWellCategory, int CurrentWellCategory)
        {
            // Each call builds its own connection. Nothing is shared between calls, and the
            // finally block closes it.
            SqlConnection connection = new SqlConnection(Properties.Settings.Default.FDCS_EXPRESS);
            SqlDataReader reader = null;
            SqlTransaction tran = null;
            try
            {
                SqlCommand command = new SqlCommand();
                connection.Open();
                // The transaction starts right after Open and is attached to the one command
                // before any statement runs. Every statement below reuses that command, so all
                // inserts and deletes commit or roll back together.
                tran = connection.BeginTransaction();
                command.Transaction = tran;
                command.Connection = connection;
                command.CommandType = CommandType.Text;
                // The parameter is added once and stays bound while CommandText changes, so every
                // statement can use @FDCS_ID. A null id is sent as an empty string, so
                // AddWithValue never receives a null value.
                command.Parameters.AddWithValue("@FDCS_ID", FDCS_ID ?? "");
                // Category 1 to 2 copies with SELECT *, which pairs columns by position.
                // FDCS_LM_CAT_I and FDCS_LM_CAT_II, and their FIELD_DATA tables, must therefore
                // have the same column count and compatible types in the same order. Otherwise the
                // insert throws and the whole move rolls back.
                if ((PrevWellCategory == 1) && (CurrentWellCategory == 2))
                {
                    command.CommandText = "INSERT INTO FDCS_LM_CAT_II SELECT * FROM FDCS_LM_CAT_I WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    // Field-data rows are copied before any delete, so the source still holds them
                    // when this SELECT runs. Every row with the id is copied, not just one.
                    command.CommandText = "INSERT INTO FDCS_LM_CAT_II_FIELD_DATA SELECT * FROM FDCS_LM_CAT_I_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    // Deletes run last, after both copies succeed. If a delete throws, the
                    // rollback also undoes the inserts above, and the record stays only in its
                    // source tables.
                    command.CommandText = "DELETE FROM FDCS_LM_CAT_I WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "DELETE FROM FDCS_LM_CAT_I_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                }
                else if ((PrevWellCategory == 1) && ((CurrentWellCategory == 3) || (CurrentWellCategory == 4)))
                {
                    // Categories 3 and 4 share FDCS_LM_FIELD, so this branch serves both. Columns
                    // are listed by name here. Only these ten header columns are copied, and any
                    // other CAT_I column is not carried over and is removed with the source row by
                    // the delete below. Target columns outside the list get their column defaults
                    // or NULL.
                    command.CommandText = "INSERT INTO FDCS_LM_FIELD(" +
                                          "[FDCS_ID]," +
                                          "[OPEN_CONTAINER]," +
                                          "[AIR_EXCLUSION]," +
                                          "[IN_SITU]," +
                                          "[TEMP_UNITS]," +
                                          "[pH_UNITS]," +
                                          "[SC_UNITS]," +
                                          "[TURB_UNITS]," +
                                          "[DO_UNITS]," +
                                          "[ORP_UNITS]) " +
                                          "SELECT " +
                                          "[FDCS_ID]," +
                                          "[OPEN_CONTAINER]," +
                                          "[AIR_EXCLUSION]," +
                                          "[IN_SITU]," +
                                          "[TEMP_UNITS]," +
                                          "[pH_UNITS]," +
                                          "[SC_UNITS]," +
                                          "[TURB_UNITS]," +
                                          "[DO_UNITS]," +
                                          "[ORP_UNITS] " +
                                          "FROM FDCS_LM_CAT_I WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();

                    // Field-data rows keep their ROW_INDEX, so the order of readings survives the
                    // move. The insert list and the select list pair up by position, and both name
                    // the same ten columns in the same order.
                    command.CommandText = "INSERT INTO FDCS_LM_FIELD_DATA(" +
                                          "[FDCS_ID]," +
                                          "[ROW_INDEX]," +
                                          "[TIME]," +
                                          "[WATER_LEVEL]," +
                                          "[TEMP]," +
                                          "[SC]," +
                                          "[DO]," +
                                          "[pH]," +
                                          "[ORP]," +
                                          "[TURB]) " +
                                          "SELECT " +
                                          "[FDCS_ID]," +
                                          "[ROW_INDEX]," +
                                          "[TIME]," +
                                          "[WATER_LEVEL]," +
                                          "[TEMP]," +
                                          "[SC]," +
                                          "[DO]," +
                                          "[pH]," +
                                          "[ORP]," +
                                          "[TURB] " +
                                          "FROM FDCS_LM_CAT_I_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();

                    // As in every branch, the deletes follow the two copies.
                    command.CommandText = "DELETE FROM FDCS_LM_CAT_I WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "DELETE FROM FDCS_LM_CAT_I_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                }
                else if ((PrevWellCategory == 1) && (CurrentWellCategory == 5))
                {
                    // Category 1 to 5 uses SELECT * again, so FDCS_LM_HIGH_VOLUME and its
                    // FIELD_DATA table must match CAT_I column for column, in order.
                    command.CommandText = "INSERT INTO FDCS_LM_HIGH_VOLUME SELECT * FROM FDCS_LM_CAT_I WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "INSERT INTO FDCS_LM_HIGH_VOLUME_FIELD_DATA SELECT * FROM FDCS_LM_CAT_I_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "DELETE FROM FDCS_LM_CAT_I WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "DELETE FROM FDCS_LM_CAT_I_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                }
                else if ((PrevWellCategory == 2) && (CurrentWellCategory == 1))
                {
                    // Category 2 to 1 is the reverse of the first branch. CAT_II rows go back into
                    // CAT_I with SELECT *, which needs the same positional column match.
                    command.CommandText = "INSERT INTO FDCS_LM_CAT_I SELECT * FROM FDCS_LM_CAT_II WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "INSERT INTO FDCS_LM_CAT_I_FIELD_DATA SELECT * FROM FDCS_LM_CAT_II_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "DELETE FROM FDCS_LM_CAT_II WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "DELETE FROM FDCS_LM_CAT_II_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                }
                else if ((PrevWellCategory == 2) && ((CurrentWellCategory == 3) || (CurrentWellCategory == 4)))
                {
                    // This is the same named-column copy into FDCS_LM_FIELD as in the category 1
                    // branch, but it reads from FDCS_LM_CAT_II. The two column lists stay in step
                    // only if both branches are edited together.
                    command.CommandText = "INSERT INTO FDCS_LM_FIELD(" +
                                          "[FDCS_ID]," +
                                          "[OPEN_CONTAINER]," +
                                          "[AIR_EXCLUSION]," +
                                          "[IN_SITU]," +
                                          "[TEMP_UNITS]," +
                                          "[pH_UNITS]," +
                                          "[SC_UNITS]," +
                                          "[TURB_UNITS]," +
                                          "[DO_UNITS]," +
                                          "[ORP_UNITS]) " +
                                          "SELECT " +
                                          "[FDCS_ID]," +
                                          "[OPEN_CONTAINER]," +
                                          "[AIR_EXCLUSION]," +
                                          "[IN_SITU]," +
                                          "[TEMP_UNITS]," +
                                          "[pH_UNITS]," +
                                          "[SC_UNITS]," +
                                          "[TURB_UNITS]," +
                                          "[DO_UNITS]," +
                                          "[ORP_UNITS] " +
                                          "FROM FDCS_LM_CAT_II WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();

                    // Field-data copy from CAT_II, mirroring the category 1 branch: the same ten
                    // columns paired by position.
                    command.CommandText = "INSERT INTO FDCS_LM_FIELD_DATA(" +
                                          "[FDCS_ID]," +
                                          "[ROW_INDEX]," +
                                          "[TIME]," +
                                          "[WATER_LEVEL]," +
                                          "[TEMP]," +
                                          "[SC]," +
                                          "[DO]," +
                                          "[pH]," +
                                          "[ORP]," +
                                          "[TURB]) " +
                                          "SELECT " +
                                          "[FDCS_ID]," +
                                          "[ROW_INDEX]," +
                                          "[TIME]," +
                                          "[WATER_LEVEL]," +
                                          "[TEMP]," +
                                          "[SC]," +
                                          "[DO]," +
                                          "[pH]," +
                                          "[ORP]," +
                                          "[TURB] " +
                                          "FROM FDCS_LM_CAT_II_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();

                    // Source rows are removed only after both inserts have run without error.
                    command.CommandText = "DELETE FROM FDCS_LM_CAT_II WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "DELETE FROM FDCS_LM_CAT_II_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                }
                else if ((PrevWellCategory == 2) && (CurrentWellCategory == 5))
                {
                    // Category 2 to 5 copies CAT_II into the HIGH_VOLUME tables by position with
                    // SELECT *, then deletes the source rows.
                    command.CommandText = "INSERT INTO FDCS_LM_HIGH_VOLUME SELECT * FROM FDCS_LM_CAT_II WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "INSERT INTO FDCS_LM_HIGH_VOLUME_FIELD_DATA SELECT * FROM FDCS_LM_CAT_II_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "DELETE FROM FDCS_LM_CAT_II WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "DELETE FROM FDCS_LM_CAT_II_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                }
                // Reached after any branch, or after none. Committing makes the copy and the
                // delete visible together.
                tran.Commit();
            }
            catch (Exception ex)
            {
                // tran stays null if Open or BeginTransaction throws, so a rollback is attempted
                // only once a transaction exists. The rollback then undoes every statement already
                // run.
                if (tran != null)
                {
                    tran.Rollback();
                }
                // The rethrown Exception carries only the message. The original exception type,
                // stack trace and SQL error details are not passed on, so callers can only catch
                // Exception.
                throw new Exception(ex.Message);
            }
            finally
            {
                if ((reader != null) && !reader.IsClosed)
                {
                    reader.Close();
                }
                // Closing here releases the connection whether the method committed, rolled back,
                // or failed before the connection opened.
                if (connection.State == ConnectionState.Open)
                {
                    connection.Close();
                }
            }
        }

        /// <summary>
        /// Opens a connection, picks the table for WellCategory, and counts the rows with that id.
        /// Returns true when the count is above zero. Returns false for a zero count, an unknown
        /// category, or a result that does not parse. For example, WellCategory 4 counts rows in
        /// FDCS_LM_FIELD, and a count of 2 gives true.
        /// </summary>
        public static bool LMDataExists(string FDCS_ID, int WellCategory)
        {
            SqlConnection connection = new SqlConnection(Properties.Settings.Default.FDCS_EXPRESS);
            SqlDataReader reader = null;
            try
            {
                SqlCommand command = new SqlCommand();
                connection.Open();
                command.Connection = connection;
                command.CommandType = CommandType.Text;
                command.Parameters.AddWithValue("@FDCS_ID", FDCS_ID ?? "");
                // This mapping matches LMMoveData. Because 3 and 4 share FDCS_LM_FIELD, either
                // category reports true for the same stored row.
                switch (WellCategory)
                {
                    case 1:
                        command.CommandText = "SELECT COUNT(*) REC_COUNT FROM FDCS_LM_CAT_I WHERE FDCS_ID = @FDCS_ID";
                        break;

                    case 2:
                        command.CommandText = "SELECT COUNT(*) REC_COUNT FROM FDCS_LM_CAT_II WHERE FDCS_ID = @FDCS_ID";
                        break;

                    case 3:
                    case 4:
                        command.CommandText = "SELECT COUNT(*) REC_COUNT FROM FDCS_LM_FIELD WHERE FDCS_ID = @FDCS_ID";
                        break;

                    case 5:
                        command.CommandText = "SELECT COUNT(*) REC_COUNT FROM FDCS_LM_HIGH_VOLUME WHERE FDCS_ID = @FDCS_ID";
                        break;

                    // An unknown category returns false before any query runs. The connection has
                    // already been opened above and is closed by finally.
                    default:
                        return false;
                }
                // COUNT(*) without GROUP BY yields exactly one row, even when no row matches; in
                // that case the count is 0.
                reader = command.ExecuteReader();
                if (reader.Read())
                {
                    int NumRec;
                    // The value is turned into text and parsed back, so a count of 3 becomes "3"
                    // and parses to 3.
                    if (int.TryParse(reader["REC_COUNT"].ToString(), out NumRec))
                    {
                        if (NumRec > 0)
                        {
                            return true;
                        }
                        return false;
                    }
                    return false;
                }
                // Reached only if the reader has no row.
                return false;
            }
            catch (Exception ex)
            {
                // Errors, including a connection that cannot open, reach the caller as a plain
                // Exception with only the original message.
                throw new Exception(ex.Message);
            }
            finally
            {
                if ((reader != null) && !reader.IsClosed)
                {
                    reader.Close();
                }
                if (connection.State == ConnectionState.Open)
                {
                    connection.Close();
                }
            }
        }

        /// <summary>
        /// Follows the same pattern as LMDataExists, for the RF tables. Category 1 counts rows in
        /// FDCS_RF_CAT_I, 2 and 3 in FDCS_RF_OTHER, and 4 in FDCS_RF_FIELD. Any other value returns
        /// false without a query. Because 2 and 3 share a table, a record stored under either one
        /// reports true for both.
        /// </summary>
        public static bool RFDataExists(string FDCS_ID, int Category)
        {
            SqlConnection connection = new SqlConnection(Properties.Settings.Default.FDCS_EXPRESS);
            SqlDataReader reader = null;
            try
            {
                SqlCommand command = new SqlCommand();
                connection.Open();
                command.Connection = connection;
                command.CommandType = CommandType.Text;
                command.Parameters.AddWithValue("@FDCS_ID", FDCS_ID ?? "");
                // The table choice follows RFMoveData's mapping, so a moved record is found under
                // its new category.
                switch (Category)
                {
                    case 1:
                        command.CommandText = "SELECT COUNT(*) REC_COUNT FROM FDCS_RF_CAT_I WHERE FDCS_ID = @FDCS_ID";
                        break;

                    case 2:
                    case 3:
                        command.CommandText = "SELECT COUNT(*) REC_COUNT FROM FDCS_RF_OTHER WHERE FDCS_ID = @FDCS_ID";
                        break;

                    case 4:
                        command.CommandText = "SELECT COUNT(*) REC_COUNT FROM FDCS_RF_FIELD WHERE FDCS_ID = @FDCS_ID";
                        break;

                    // Categories outside 1 to 4 return false without querying, after the
                    // connection has already been opened.
                    default:
                        return false;
                }
                // Reads the single COUNT row. The result is true only when it parses to more than
                // zero.
                reader = command.ExecuteReader();
                if (reader.Read())
                {
                    int NumRec;
                    if (int.TryParse(reader["REC_COUNT"].ToString(), out NumRec))
                    {
                        if (NumRec > 0)
                        {
                            return true;
                        }
                        return false;
                    }
                    return false;
                }
                return false;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            finally
            {
                if ((reader != null) && !reader.IsClosed)
                {
                    reader.Close();
                }
                if (connection.State == ConnectionState.Open)
                {
                    connection.Close();
                }
            }
        }

        /// <summary>
        /// Moves an RF record between three table pairs in one transaction: FDCS_RF_CAT_I for
        /// category 1, FDCS_RF_OTHER for 2 and 3, and FDCS_RF_FIELD for 4, each with its own
        /// _FIELD_DATA table. The outer branch is chosen by PrevCategory and names the source. An
        /// inner switch on CurrentCategory picks the target, and then the source rows are deleted.
        /// A move between 2 and 3, or to the same category, matches no branch, so the data stays
        /// where it is. Every copy lists its columns by name.
        /// </summary>
        public static void RFMoveData(string FDCS_ID, int PrevCategory, int CurrentCategory)
        {
            SqlConnection connection = new SqlConnection(Properties.Settings.Default.FDCS_EXPRESS);
            SqlDataReader reader = null;
            SqlTransaction tran = null;
            try
            {
                SqlCommand command = new SqlCommand();
                connection.Open();
                // BeginTransaction follows Open, and the command is bound to the transaction, so
                // every insert and delete below joins it.
                tran = connection.BeginTransaction();
                command.Transaction = tran;
                command.Connection = connection;
                command.CommandType = CommandType.Text;
                // A null id becomes an empty string. It is bound once and used by every statement.
                command.Parameters.AddWithValue("@FDCS_ID", FDCS_ID ?? "");
                // The source is CAT_I. The deletes after the inner switch run whatever value
                // CurrentCategory has, as long as it differs from 1.
                if ((PrevCategory == 1) && (CurrentCategory != PrevCategory))
                {
                    // The inner switch chooses the target. Cases 2 and 3 share the copy into
                    // OTHER.
                    switch (CurrentCategory)
                    {
                        case 2:
                        case 3:
                            // Category 1 to 2 or 3: all 17 header columns carry over, including
                            // PURGE_START_TIME, PURGE_END_TIME, the purge volumes and FLOW_RATE.
                            // They are paired by position between the insert list and the select
                            // list.
                            command.CommandText = "INSERT INTO FDCS_RF_OTHER(" +
                                                  "[FDCS_ID]," +
                                                  "[PURGE_START_TIME]," +
                                                  "[PURGE_END_TIME]," +
                                                  "[MINIMUM_PURGE_VOLUME]," +
                                                  "[FLOW_RATE]," +
                                                  "[ACTUAL_PURGE_VOLUME]," +
                                                  "[OPEN_CONTAINER]," +
                                                  "[AIR_EXCLUSION]," +
                                                  "[IN_SITU]," +
                                                  "[VOLUME_UNITS]," +
                                                  "[TEMP_UNITS]," +
                                                  "[SC_UNITS]," +
                                                  "[DO_UNITS]," +
                                                  "[pH_UNITS]," +
                                                  "[ORP_UNITS]," +
                                                  "[TURB_UNITS]," +
                                                  "[FLOW_RATE_UNITS]) " +
                                                  "SELECT " +
                                                  "[FDCS_ID]," +
                                                  "[PURGE_START_TIME]," +
                                                  "[PURGE_END_TIME]," +
                                                  "[MINIMUM_PURGE_VOLUME]," +
                                                  "[FLOW_RATE]," +
                                                  "[ACTUAL_PURGE_VOLUME]," +
                                                  "[OPEN_CONTAINER]," +
                                                  "[AIR_EXCLUSION]," +
                                                  "[IN_SITU]," +
                                                  "[VOLUME_UNITS]," +
                                                  "[TEMP_UNITS]," +
                                                  "[SC_UNITS]," +
                                                  "[DO_UNITS]," +
                                                  "[pH_UNITS]," +
                                                  "[ORP_UNITS]," +
                                                  "[TURB_UNITS]," +
                                                  "[FLOW_RATE_UNITS] " +
                                                  "FROM FDCS_RF_CAT_I WHERE FDCS_ID = @FDCS_ID";
                            command.ExecuteNonQuery();

                            // The CAT_I and OTHER field-data tables use the same twelve column
                            // names, so each reading row, including TOTAL_VOLUME_PURGED, copies
                            // name for name.
                            command.CommandText = "INSERT INTO FDCS_RF_OTHER_FIELD_DATA(" +
                                                  "[FDCS_ID]," +
                                                  "[ROW_INDEX]," +
                                                  "[TIME]," +
                                                  "[TOTAL_VOLUME_PURGED]," +
                                                  "[FLOW_RATE]," +
                                                  "[WATER_LEVEL]," +
                                                  "[TEMP]," +
                                                  "[SC]," +
                                                  "[DO]," +
                                                  "[pH]," +
                                                  "[ORP]," +
                                                  "[TURB]) " +
                                                  "SELECT " +
                                                  "[FDCS_ID]," +
                                                  "[ROW_INDEX]," +
                                                  "[TIME]," +
                                                  "[TOTAL_VOLUME_PURGED]," +
                                                  "[FLOW_RATE]," +
                                                  "[WATER_LEVEL]," +
                                                  "[TEMP]," +
                                                  "[SC]," +
                                                  "[DO]," +
                                                  "[pH]," +
                                                  "[ORP]," +
                                                  "[TURB] " +
                                                  "FROM FDCS_RF_CAT_I_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                            command.ExecuteNonQuery();
                            break;

                        // Only case 4 targets the FIELD tables.
                        case 4:
                            // Category 1 to 4: FDCS_RF_FIELD receives only eleven columns, namely
                            // the id, OPEN_CONTAINER, AIR_EXCLUSION, IN_SITU and the unit columns.
                            // The purge times, purge volumes, FLOW_RATE and FLOW_RATE_UNITS of
                            // CAT_I are not carried over.
                            command.CommandText = "INSERT INTO FDCS_RF_FIELD(" +
                                                  "[FDCS_ID]," +
                                                  "[OPEN_CONTAINER]," +
                                                  "[AIR_EXCLUSION]," +
                                                  "[IN_SITU]," +
                                                  "[VOLUME_UNITS]," +
                                                  "[TEMP_UNITS]," +
                                                  "[pH_UNITS]," +
                                                  "[SC_UNITS]," +
                                                  "[TURB_UNITS]," +
                                                  "[DO_UNITS]," +
                                                  "[ORP_UNITS]) " +
                                                  "SELECT " +
                                                  "[FDCS_ID]," +
                                                  "[OPEN_CONTAINER]," +
                                                  "[AIR_EXCLUSION]," +
                                                  "[IN_SITU]," +
                                                  "[VOLUME_UNITS]," +
                                                  "[TEMP_UNITS]," +
                                                  "[pH_UNITS]," +
                                                  "[SC_UNITS]," +
                                                  "[TURB_UNITS]," +
                                                  "[DO_UNITS]," +
                                                  "[ORP_UNITS] " +
                                                  "FROM FDCS_RF_CAT_I WHERE FDCS_ID = @FDCS_ID";
                            command.ExecuteNonQuery();

                            // The target column here is TOTAL_VOLUME, while the source column is
                            // TOTAL_VOLUME_PURGED. INSERT ... SELECT pairs columns by position, so
                            // the fourth selected column fills the fourth listed one; for example,
                            // a purged total of 12.5 lands in TOTAL_VOLUME. Reordering either list
                            // without the other would shift values into the wrong columns.
                            command.CommandText = "INSERT INTO FDCS_RF_FIELD_DATA(" +
                                                  "[FDCS_ID]," +
                                                  "[ROW_INDEX]," +
                                                  "[TIME]," +
                                                  "[TOTAL_VOLUME]," +
                                                  "[FLOW_RATE]," +
                                                  "[WATER_LEVEL]," +
                                                  "[TEMP]," +
                                                  "[SC]," +
                                                  "[DO]," +
                                                  "[pH]," +
                                                  "[ORP]," +
                                                  "[TURB]) " +
                                                  "SELECT " +
                                                  "[FDCS_ID]," +
                                                  "[ROW_INDEX]," +
                                                  "[TIME]," +
                                                  "[TOTAL_VOLUME_PURGED]," +
                                                  "[FLOW_RATE]," +
                                                  "[WATER_LEVEL]," +
                                                  "[TEMP]," +
                                                  "[SC]," +
                                                  "[DO]," +
                                                  "[pH]," +
                                                  "[ORP]," +
                                                  "[TURB] " +
                                                  "FROM FDCS_RF_CAT_I_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                            command.ExecuteNonQuery();
                            break;
                    }
                    // Deletes the CAT_I header and field-data rows after the switch, whichever
                    // case ran.
                    command.CommandText = "DELETE FROM FDCS_RF_CAT_I WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "DELETE FROM FDCS_RF_CAT_I_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                }
                else if (((PrevCategory == 2) || (PrevCategory == 3)) && ((CurrentCategory != 2) && (CurrentCategory != 3)))
                {
                    // The source is FDCS_RF_OTHER (category 2 or 3). This branch is entered only
                    // for a target outside 2 and 3, because those two share the table.
                    switch (CurrentCategory)
                    {
                        case 1:
                            // Back into CAT_I, all 17 header columns carry over. Here
                            // FLOW_RATE_UNITS sits right after VOLUME_UNITS in both lists, unlike
                            // the copy from CAT_I into OTHER. Each insert list is paired with its
                            // own select list, so only the order within one statement matters.
                            command.CommandText = "INSERT INTO FDCS_RF_CAT_I(" +
                                                  "[FDCS_ID]," +
                                                  "[PURGE_START_TIME]," +
                                                  "[PURGE_END_TIME]," +
                                                  "[MINIMUM_PURGE_VOLUME]," +
                                                  "[FLOW_RATE]," +
                                                  "[ACTUAL_PURGE_VOLUME]," +
                                                  "[OPEN_CONTAINER]," +
                                                  "[AIR_EXCLUSION]," +
                                                  "[IN_SITU]," +
                                                  "[VOLUME_UNITS]," +
                                                  "[FLOW_RATE_UNITS]," +
                                                  "[TEMP_UNITS]," +
                                                  "[SC_UNITS]," +
                                                  "[DO_UNITS]," +
                                                  "[pH_UNITS]," +
                                                  "[ORP_UNITS]," +
                                                  "[TURB_UNITS]) " +
                                                  "SELECT " +
                                                  "[FDCS_ID]," +
                                                  "[PURGE_START_TIME]," +
                                                  "[PURGE_END_TIME]," +
                                                  "[MINIMUM_PURGE_VOLUME]," +
                                                  "[FLOW_RATE]," +
                                                  "[ACTUAL_PURGE_VOLUME]," +
                                                  "[OPEN_CONTAINER]," +
                                                  "[AIR_EXCLUSION]," +
                                                  "[IN_SITU]," +
                                                  "[VOLUME_UNITS]," +
                                                  "[FLOW_RATE_UNITS]," +
                                                  "[TEMP_UNITS]," +
                                                  "[SC_UNITS]," +
                                                  "[DO_UNITS]," +
                                                  "[pH_UNITS]," +
                                                  "[ORP_UNITS]," +
                                                  "[TURB_UNITS] " +
                                                  "FROM FDCS_RF_OTHER WHERE FDCS_ID = @FDCS_ID";
                            command.ExecuteNonQuery();

                            // Both field-data tables use TOTAL_VOLUME_PURGED, so rows copy name
                            // for name.
                            command.CommandText = "INSERT INTO FDCS_RF_CAT_I_FIELD_DATA(" +
                                                  "[FDCS_ID]," +
                                                  "[ROW_INDEX]," +
                                                  "[TIME]," +
                                                  "[TOTAL_VOLUME_PURGED]," +
                                                  "[FLOW_RATE]," +
                                                  "[WATER_LEVEL]," +
                                                  "[TEMP]," +
                                                  "[SC]," +
                                                  "[DO]," +
                                                  "[pH]," +
                                                  "[ORP]," +
                                                  "[TURB]) " +
                                                  "SELECT " +
                                                  "[FDCS_ID]," +
                                                  "[ROW_INDEX]," +
                                                  "[TIME]," +
                                                  "[TOTAL_VOLUME_PURGED]," +
                                                  "[FLOW_RATE]," +
                                                  "[WATER_LEVEL]," +
                                                  "[TEMP]," +
                                                  "[SC]," +
                                                  "[DO]," +
                                                  "[pH]," +
                                                  "[ORP]," +
                                                  "[TURB] " +
                                                  "FROM FDCS_RF_OTHER_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                            command.ExecuteNonQuery();
                            break;

                        case 4:
                            // Category 2 or 3 to 4: as in the CAT_I to FIELD move, only the eleven
                            // id, flag and unit columns go into FDCS_RF_FIELD.
                            command.CommandText = "INSERT INTO FDCS_RF_FIELD(" +
                                                  "[FDCS_ID]," +
                                                  "[OPEN_CONTAINER]," +
                                                  "[AIR_EXCLUSION]," +
                                                  "[IN_SITU]," +
                                                  "[VOLUME_UNITS]," +
                                                  "[TEMP_UNITS]," +
                                                  "[pH_UNITS]," +
                                                  "[SC_UNITS]," +
                                                  "[TURB_UNITS]," +
                                                  "[DO_UNITS]," +
                                                  "[ORP_UNITS]) " +
                                                  "SELECT " +
                                                  "[FDCS_ID]," +
                                                  "[OPEN_CONTAINER]," +
                                                  "[AIR_EXCLUSION]," +
                                                  "[IN_SITU]," +
                                                  "[VOLUME_UNITS]," +
                                                  "[TEMP_UNITS]," +
                                                  "[pH_UNITS]," +
                                                  "[SC_UNITS]," +
                                                  "[TURB_UNITS]," +
                                                  "[DO_UNITS]," +
                                                  "[ORP_UNITS] " +
                                                  "FROM FDCS_RF_OTHER WHERE FDCS_ID = @FDCS_ID";
                            command.ExecuteNonQuery();

                            // Again, TOTAL_VOLUME_PURGED from the source fills TOTAL_VOLUME in
                            // FDCS_RF_FIELD_DATA by position.
                            command.CommandText = "INSERT INTO FDCS_RF_FIELD_DATA(" +
                                                  "[FDCS_ID]," +
                                                  "[ROW_INDEX]," +
                                                  "[TIME]," +
                                                  "[TOTAL_VOLUME]," +
                                                  "[FLOW_RATE]," +
                                                  "[WATER_LEVEL]," +
                                                  "[TEMP]," +
                                                  "[SC]," +
                                                  "[DO]," +
                                                  "[pH]," +
                                                  "[ORP]," +
                                                  "[TURB]) " +
                                                  "SELECT " +
                                                  "[FDCS_ID]," +
                                                  "[ROW_INDEX]," +
                                                  "[TIME]," +
                                                  "[TOTAL_VOLUME_PURGED]," +
                                                  "[FLOW_RATE]," +
                                                  "[WATER_LEVEL]," +
                                                  "[TEMP]," +
                                                  "[SC]," +
                                                  "[DO]," +
                                                  "[pH]," +
                                                  "[ORP]," +
                                                  "[TURB] " +
                                                  "FROM FDCS_RF_OTHER_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                            command.ExecuteNonQuery();
                            break;
                    }
                    // Removes the OTHER rows after the switch. Reached for any target other than 2
                    // or 3.
                    command.CommandText = "DELETE FROM FDCS_RF_OTHER WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "DELETE FROM FDCS_RF_OTHER_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                }
                else if ((PrevCategory == 4) && (CurrentCategory != PrevCategory))
                {
                    // The source is FDCS_RF_FIELD, whose header lists no purge or flow columns.
                    // The copies into CAT_I or OTHER therefore fill only the eleven shared columns
                    // and leave the rest at their defaults or NULL.
                    switch (CurrentCategory)
                    {
                        // Category 4 to 1.
                        case 1:
                            command.CommandText = "INSERT INTO FDCS_RF_CAT_I(" +
                                                  "[FDCS_ID]," +
                                                  "[OPEN_CONTAINER]," +
                                                  "[AIR_EXCLUSION]," +
                                                  "[IN_SITU]," +
                                                  "[VOLUME_UNITS]," +
                                                  "[TEMP_UNITS]," +
                                                  "[SC_UNITS]," +
                                                  "[DO_UNITS]," +
                                                  "[pH_UNITS]," +
                                                  "[ORP_UNITS]," +
                                                  "[TURB_UNITS]) " +
                                                  "SELECT " +
                                                  "[FDCS_ID]," +
                                                  "[OPEN_CONTAINER]," +
                                                  "[AIR_EXCLUSION]," +
                                                  "[IN_SITU]," +
                                                  "[VOLUME_UNITS]," +
                                                  "[TEMP_UNITS]," +
                                                  "[SC_UNITS]," +
                                                  "[DO_UNITS]," +
                                                  "[pH_UNITS]," +
                                                  "[ORP_UNITS]," +
                                                  "[TURB_UNITS] " +
                                                  "FROM FDCS_RF_FIELD WHERE FDCS_ID = @FDCS_ID";
                            command.ExecuteNonQuery();

                            // This reverses the field-data column mapping: TOTAL_VOLUME from
                            // FDCS_RF_FIELD_DATA fills TOTAL_VOLUME_PURGED in CAT_I, again by
                            // position.
                            command.CommandText = "INSERT INTO FDCS_RF_CAT_I_FIELD_DATA(" +
                                                  "[FDCS_ID]," +
                                                  "[ROW_INDEX]," +
                                                  "[TIME]," +
                                                  "[TOTAL_VOLUME_PURGED]," +
                                                  "[FLOW_RATE]," +
                                                  "[WATER_LEVEL]," +
                                                  "[TEMP]," +
                                                  "[SC]," +
                                                  "[DO]," +
                                                  "[pH]," +
                                                  "[ORP]," +
                                                  "[TURB]) " +
                                                  "SELECT " +
                                                  "[FDCS_ID]," +
                                                  "[ROW_INDEX]," +
                                                  "[TIME]," +
                                                  "[TOTAL_VOLUME]," +
                                                  "[FLOW_RATE]," +
                                                  "[WATER_LEVEL]," +
                                                  "[TEMP]," +
                                                  "[SC]," +
                                                  "[DO]," +
                                                  "[pH]," +
                                                  "[ORP]," +
                                                  "[TURB] " +
                                                  "FROM FDCS_RF_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                            command.ExecuteNonQuery();
                            break;

                        // Categories 2 and 3 both land in FDCS_RF_OTHER.
                        case 2:
                        case 3:
                            command.CommandText = "INSERT INTO FDCS_RF_OTHER(" +
                                                  "[FDCS_ID]," +
                                                  "[OPEN_CONTAINER]," +
                                                  "[AIR_EXCLUSION]," +
                                                  "[IN_SITU]," +
                                                  "[VOLUME_UNITS]," +
                                                  "[TEMP_UNITS]," +
                                                  "[SC_UNITS]," +
                                                  "[DO_UNITS]," +
                                                  "[pH_UNITS]," +
                                                  "[ORP_UNITS]," +
                                                  "[TURB_UNITS]) " +
                                                  "SELECT " +
                                                  "[FDCS_ID]," +
                                                  "[OPEN_CONTAINER]," +
                                                  "[AIR_EXCLUSION]," +
                                                  "[IN_SITU]," +
                                                  "[VOLUME_UNITS]," +
                                                  "[TEMP_UNITS]," +
                                                  "[SC_UNITS]," +
                                                  "[DO_UNITS]," +
                                                  "[pH_UNITS]," +
                                                  "[ORP_UNITS]," +
                                                  "[TURB_UNITS] " +
                                                  "FROM FDCS_RF_FIELD WHERE FDCS_ID = @FDCS_ID";
                            command.ExecuteNonQuery();

                            // The same reverse mapping applies into FDCS_RF_OTHER_FIELD_DATA:
                            // TOTAL_VOLUME becomes TOTAL_VOLUME_PURGED.
                            command.CommandText = "INSERT INTO FDCS_RF_OTHER_FIELD_DATA(" +
                                                  "[FDCS_ID]," +
                                                  "[ROW_INDEX]," +
                                                  "[TIME]," +
                                                  "[TOTAL_VOLUME_PURGED]," +
                                                  "[FLOW_RATE]," +
                                                  "[WATER_LEVEL]," +
                                                  "[TEMP]," +
                                                  "[SC]," +
                                                  "[DO]," +
                                                  "[pH]," +
                                                  "[ORP]," +
                                                  "[TURB]) " +
                                                  "SELECT " +
                                                  "[FDCS_ID]," +
                                                  "[ROW_INDEX]," +
                                                  "[TIME]," +
                                                  "[TOTAL_VOLUME]," +
                                                  "[FLOW_RATE]," +
                                                  "[WATER_LEVEL]," +
                                                  "[TEMP]," +
                                                  "[SC]," +
                                                  "[DO]," +
                                                  "[pH]," +
                                                  "[ORP]," +
                                                  "[TURB] " +
                                                  "FROM FDCS_RF_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                            command.ExecuteNonQuery();
                            break;
                    }
                    // Deletes the FIELD rows for any target other than 4, after whichever copy
                    // ran.
                    command.CommandText = "DELETE FROM FDCS_RF_FIELD WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                    command.CommandText = "DELETE FROM FDCS_RF_FIELD_DATA WHERE FDCS_ID = @FDCS_ID";
                    command.ExecuteNonQuery();
                }
                // Commits even when no branch matched; in that case nothing has changed.
                tran.Commit();
            }
            catch (Exception ex)
            {
                // A failing insert or delete rolls back the whole move, so the record stays in its
                // source tables.
                if (tran != null)
                {
                    tran.Rollback();
                }
                // Only the message survives the rethrow.
                throw new Exception(ex.Message);
            }
            finally
            {
                if ((reader != null) && !reader.IsClosed)
                {
                    reader.Close();
                }
                if (connection.State == ConnectionState.Open)
                {
                    connection.Close();
                }
            }
        }

        /// <summary>
        /// The members take the default values 0 to 4 in declared order, with Ignore as 0 and
        /// MeasurementRead as 4. Inserting a member in the middle renumbers every member after it.
        /// </summary>
        public enum DataPortMode
        {
            Ignore,
            Identify,
            MeasurementInitiate,
            MeasurementPending,
            MeasurementRead
        }
    }
}
