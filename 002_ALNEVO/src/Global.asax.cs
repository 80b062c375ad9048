/*
 * Handles unhandled application errors by sorting the last server error into known kinds and
 * sending each to ErrorLogic.InternalError with a matching InternalErrorCode. The kinds are a 404,
 * request validation, a viewstate failure and an over-long request. Each handled kind clears the
 * error first and returns, so the order of the tests decides which code wins. Any other error is
 * reported and cleared only when the ErrorEmailAddress app setting is non-empty; otherwise it
 * stays uncleared and ASP.NET's default error handling proceeds.
 */
using System;
using System.Web;
using System.Configuration;


namespace ALNEVO
{
    public class Global : System.Web.HttpApplication
    {
        public void Application_Error(object sender, EventArgs e)
        {
            // Fires when an unhandled error occurs
            var lastError = Server.GetLastError();

            // The exact-type test means a derived HttpException, such as
            // HttpRequestValidationException, skips this branch and is caught by the
            // base-exception test below.
            if (lastError.GetType() == typeof(HttpException))
            {
                var httpException = (HttpException)lastError;
                if (httpException.GetHttpCode() == 404)
                {
                    Server.ClearError();
                    Logic.ErrorLogic.InternalError(Model.Enums.InternalErrorCode.unknownPage);
                    return;
                }
            }
            if (lastError.GetBaseException() is HttpRequestValidationException)
            {
                Server.ClearError();
                Logic.ErrorLogic.InternalError(Model.Enums.InternalErrorCode.dodgyCharacters);
                return;
            }
            // Matching is on lowercased message text of the outer or innermost exception, so any
            // wording change in the framework's messages would let these errors fall through to
            // the email report.
            if (lastError.Message.ToLower().Contains("viewstate") || 
                (lastError.GetBaseException() != null && (lastError.GetBaseException().Message.ToLower().Contains("viewstate") ||
                    lastError.GetBaseException().Message.ToLower().Contains("unable to validate data"))))
            {
                Server.ClearError();
                Logic.ErrorLogic.InternalError(Model.Enums.InternalErrorCode.problemViewstate);
                return;
            }

            if (lastError.GetBaseException() != null &&
                (lastError.GetBaseException().Message.ToLower().Contains("maximum request length exceeded") ||
                 lastError.GetBaseException().Message.ToLower().Contains("upload size exceeds httpruntime limit")))
            {
                Server.ClearError();
                Logic.ErrorLogic.InternalError(Model.Enums.InternalErrorCode.maximumrequestlengthexceeded);
                return;
            }

            // With no address configured nothing is cleared here, leaving the error to the
            // framework's own handling.
            var recipientAddress = ConfigurationManager.AppSettings["ErrorEmailAddress"];
            if (!string.IsNullOrEmpty(recipientAddress))
            {
                try
                {
                    // The innermost exception is reported; if ReportError throws, the empty catch
                    // skips ClearError, so the error is left for default handling.
                    lastError = lastError.GetBaseException();
                    Logic.ErrorLogic.ReportError(lastError, Request.Url.ToString(), recipientAddress);
                    Server.ClearError();
                    Logic.ErrorLogic.InternalError(Model.Enums.InternalErrorCode.untrappedError);
                }
                catch
                { }
            }
        }
    }
}
