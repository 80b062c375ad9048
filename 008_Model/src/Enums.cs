/*
 * Groups the application's enumerations inside one class, so callers refer to them as
 * Enums.AccessLevel and so on; the class itself holds no state.
 */
namespace Model
{
    public class Enums
    {
        #region Constructors

        public Enums()
        {
        }

        #endregion

        #region Enums


        /// <summary>
        /// Members have implicit values, so noaccess is 0, webuser 1 and maintenanceuser 2, and an
        /// unset AccessLevel defaults to noaccess.
        /// </summary>
        public enum AccessLevel
        {
            noaccess,
            webuser,
            maintenanceuser
        }


        public enum ButtonAction
        {
            indexLookup,
            webLookup,
            documentLookup
        }

        /// <summary>
        /// These codes have no explicit values, so their numbers follow declaration order, and
        /// inserting a member shifts every later number.
        /// </summary>
        public enum InternalErrorCode
        {
            missingConfigurationFile,
            invalidConfigurationFile,
            missingDatabaseNameNode,
            missingDatabaseDirectoryNode,
            missingConnectionString,
            missingSqlConnectionString,
            loggingProblem,
            unknownPage,
            dodgyCharacters,
            problemViewstate,
            invalidEditId,
            cantchangepassword,
            cantchangepassword2,
            invaliduserlistrequest,
            invalidgrouplistrequest,
            untrappedError,
            backafterlogout,
            invalidattachmentrequest,
            unknownattachment,
            attachmentsnotsupported,
            invalidattachmentlistrequest,
            maximumrequestlengthexceeded
        }


        public enum Popularity
        {
            popular,
            normal,
            obscure
        }

        #endregion

    }
}
