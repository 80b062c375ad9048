/*
 * Reports failures in two ways. InternalError redirects the current response to
 * InternalError.aspx, passing the error code's name as id. ReportError emails a plain-text report
 * with the page URL, the local date and time, and either the given text or an exception's message
 * and stack trace; the exception overload only formats text and passes it on.
 */
using System;
using System.Net.Mail;
using System.Text;
using System.Web;

using static Model.Enums;

namespace Logic
{
    public static class ErrorLogic
    {
        public static void InternalError(InternalErrorCode internalErrorCode)
        {
            HttpContext.Current.Response.Redirect("~/InternalError.aspx?id=" + internalErrorCode.ToString());
        }

        public static void ReportError(Exception exception, string pageUrl, string errorEmailAddress)
        {
            StringBuilder message = new StringBuilder(2000);
            message.AppendLine("Problem is: " + exception.Message);
            message.AppendLine("Stack trace:");
            message.Append(exception.StackTrace);
            ReportError(message.ToString(), pageUrl, errorEmailAddress);
        }

        public static void ReportError(string errorMessage, string requestUrl, String errorEmailAddress)
        {
            StringBuilder message = new StringBuilder(2000);
            message.AppendLine("Error in the ALNEVO application.");
            message.AppendLine(string.Empty);
            message.AppendLine("Problem found in page: " + requestUrl);
            message.AppendLine(String.Format("on {0:d MMMM yyyy} at {1:HH:mm}", DateTime.Now, DateTime.Now));
            message.AppendLine(string.Empty);
            message.Append(errorMessage);

            MailMessage email = new MailMessage();
            email.To.Add(errorEmailAddress);
            email.Subject = "Local Information System problem";
            email.Body = message.ToString();

            // No host or sender is set here, so SmtpClient and the message rely on the
            // application's configured mail settings.
            SmtpClient client = new SmtpClient();
            client.Send(email);
        }
    }
}
