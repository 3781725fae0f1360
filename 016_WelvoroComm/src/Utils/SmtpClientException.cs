/*
 * Exception that keeps its error text in its own ErrorMessage property and does not pass it to the
 * base Message.
 */
using System;

namespace Welvoro.Comm.Utils {
    public class SmtpClientException : Exception {
        public string ErrorMessage { get { return errorMessage; } }
        private string errorMessage = "";

        public SmtpClientException(string error_message) {
            errorMessage = error_message;
        }
    }
}
