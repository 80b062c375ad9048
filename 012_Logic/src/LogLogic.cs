using System;
using System.IO;
using System.Text;

namespace Logic
{
    public static class LogLogic
    {
        /// <summary>
        /// Logs the various transactions made to the system.
        /// </summary>
        /// <param name="logType">The type of transaction performed.</param>
        /// <param name="searchText">The text that was searched for, where applicable.</param>
        /// <param name="numberOfMatches">The number of results matching the search terms from the last search, where applicable.</param>
        /// <param name="accessToken">The user's access token rights for the system.</param>
        /// <param name="config">The configuration values for the system.</param>
        public static void LogAction(string logType, string searchText, int numberOfMatches, Model.AccessToken accessToken, Model.ConfigurationValues config)
        {
            // Logging is switched off when no directory is configured.
            if (string.IsNullOrEmpty(config.LogDirectory))
            {
                return;
            }

            // CSV quoting: fields holding a quote or a comma are wrapped in quotes with inner
            // quotes doubled, e.g. a,"b becomes "a,""b".
            if (searchText.Contains("\"") || searchText.Contains(","))
            {
                searchText = "\"" + searchText.Replace("\"", "\"\"") + "\"";
            }

            try
            {
                // One file per month, named year-month, e.g. 2024-03.csv, opened for append and
                // created when missing. It is written as ASCII, so non-ASCII characters are lost.
                using (FileStream fs = new FileStream(Path.Combine(config.LogDirectory, DateTime.Now.Year.ToString() + "-" + DateTime.Now.Month.ToString("00") + ".csv"), FileMode.Append))
                using (StreamWriter sw = new StreamWriter(fs, Encoding.ASCII))
                {
                    if (logType == "S")
                    {
                        // An "S" entry leaves the search and match columns empty, but keeps the
                        // same column count as the other rows.
                        sw.WriteLine("{0},{1},,,intranet,{2},{3}", DateTime.Now.ToString("d MMMM yyyy HH:mm"), logType, accessToken.UserId, accessToken.Group == null ? "None" : accessToken.Group.GroupId);
                    }
                    else
                    {
                        // A negative match count means "not applicable", which leaves that column
                        // empty.
                        if (numberOfMatches < 0)
                        {
                            sw.WriteLine("{0},{1},{2},,intranet,{3},{4}", DateTime.Now.ToString("d MMMM yyyy HH:mm"), logType, searchText, accessToken.UserId, accessToken.Group == null ? "None" : accessToken.Group.GroupId);
                        }
                        else
                        {
                            sw.WriteLine("{0},{1},{2},{3},intranet,{4},{5}", DateTime.Now.ToString("d MMMM yyyy HH:mm"), logType, searchText, numberOfMatches.ToString(), accessToken.UserId, accessToken.Group == null ? "None" : accessToken.Group.GroupId);
                        }
                    }
                }
            }
            catch
            {
                ErrorLogic.InternalError(Model.Enums.InternalErrorCode.loggingProblem);
            }
        }
    }
}
