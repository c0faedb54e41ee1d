/*
 * Carries a server manager failure either as a plain message or as the server's error id and
 * message pair; getErrorId is null for the plain form.
 */
namespace com.quavanex.catjwsinfra.catjwsicppdispatcher {
    using System;

    public class ServerManagerException : java.lang.Exception {
        private string _errorId;
        private string _errorMsg;

        public ServerManagerException(string message)
            : base(message) {
        }

        public ServerManagerException(string errorId, string errorMsg) {
            _errorId = errorId;
            _errorMsg = errorMsg;
        }

        public virtual string getErrorId() {
            return (_errorId);
        }

        public virtual string getErrorMessage() {
            return (_errorMsg);
        }

        public override string ToString() {
            // The id/message text is used only when both are set. Otherwise it falls back to the
            // base text, which for the pair constructor has no message.
            if (_errorId != null && _errorMsg != null) {
                return ("ServerManagerException: " + "errorId = " + _errorId + " ; " + "errorMsg = " + _errorMsg);
            }
            else {
                return (base.ToString());
            }
        }
    }
}
