/*
 * Looks up the LOCATION_TYPE of one location code in the FDCS_CLIENT database, on a connection
 * opened and closed within the call. Returns an empty string when no row matches.
 */
namespace FDCS_CLIENT
{
    using System;
    using System.Data.SqlClient;

    internal class LOCATION
    {
        public static string Get_LOCATION_TYPE(string LOCATION_CODE)
        {
            SqlConnection connection = new SqlConnection(Properties.Settings.Default.FDCS_EXPRESS);
            SqlDataReader reader = null;
            try
            {
                SqlCommand command = new SqlCommand();
                connection.Open();
                command.Connection = connection;
                command.CommandType = System.Data.CommandType.Text;
                command.CommandText = "SELECT LOCATION_TYPE FROM [FDCS_CLIENT].[dbo].LOCATION WHERE LOCATION_CODE = @LOCATION_CODE";
                // The code is trimmed, so " B12 " matches "B12". A null code throws inside the try
                // and comes back as a plain Exception.
                command.Parameters.AddWithValue("@LOCATION_CODE", LOCATION_CODE.ToString().Trim());
                reader = command.ExecuteReader();
                if (reader.Read())
                {
                    // Only the first matching row is read. A NULL LOCATION_TYPE also comes back as
                    // an empty string, through DBNull.ToString.
                    return reader["LOCATION_TYPE"].ToString();
                }
                return "";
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
                if (connection.State == System.Data.ConnectionState.Open)
                {
                    connection.Close();
                }
            }
        }
    }
}
