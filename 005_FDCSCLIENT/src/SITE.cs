/*
 * Returns the SITE_INFO_ID for a site code as a string, reading the first matching row on a
 * connection opened and closed per call. Returns an empty string when nothing matches.
 */
namespace FDCS_CLIENT
{
    using System;
    using System.Data.SqlClient;

    internal class SITE
    {
        public static string Get_SITE_INFO_ID(string SITE_CODE)
        {
            SqlConnection connection = new SqlConnection(Properties.Settings.Default.FDCS_EXPRESS);
            SqlDataReader reader = null;
            try
            {
                SqlCommand command = new SqlCommand();
                connection.Open();
                command.Connection = connection;
                command.CommandType = System.Data.CommandType.Text;
                command.CommandText = "SELECT SITE_INFO_ID FROM [FDCS_CLIENT].[dbo].SITE WHERE SITE_CODE = @SITE_CODE";
                // Unlike the location lookup, the code is not trimmed and is compared as passed. A
                // null code is sent as an empty string.
                command.Parameters.AddWithValue("@SITE_CODE", SITE_CODE ?? "");
                reader = command.ExecuteReader();
                if (reader.Read())
                {
                    // A NULL SITE_INFO_ID and a missing row both yield an empty string.
                    return reader["SITE_INFO_ID"].ToString();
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
