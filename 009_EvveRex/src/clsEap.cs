/*
 * Holds the EAP method, inner method, user ID and password, and renders them as an at+rsi_eap
 * command. clsNorviRel adds that command to its join sequence only when clsJoin.securityMode is 4
 * or 5, placing it before the scan command. Both constructors load the same defaults. The string
 * constructor also clears goodSet if setFromCmd reports failure.
 */
using System.Diagnostics;
using System.Linq;
using System.Text;

namespace EvveRex
{
    public class clsEap
    {
        private string _userPW;
        private string _userID;
        private string _innerMethod;
        private string _eapMethod;
        private bool _goodSet;
        /// <summary>
        /// Fields go out in the order method, inner method, user ID, password, followed by a fixed
        /// trailing 0. With the defaults the result is
        /// at+rsi_eap=TLS,MSCHAPV2,Undefined,Undefined,0.
        /// </summary>
        public string getRPCmd()
        {
            var cmd = new StringBuilder("at+rsi_eap=");
            cmd.Append(_eapMethod).Append(",");
            cmd.Append(_innerMethod).Append(",");
            cmd.Append(_userID).Append(",");
            cmd.Append(_userPW).Append(",0");
            return cmd.ToString();
        }

        public bool setFromCmd(string inCmd)
        {
            return false;
        }

        public string userPW
        {
            [DebuggerNonUserCode()]
            get
            {
                return _userPW;
            }

            [DebuggerNonUserCode()]
            set
            {
                _userPW = value;
            }
        }

        public string userID
        {
            [DebuggerNonUserCode()]
            get
            {
                return _userID;
            }

            [DebuggerNonUserCode()]
            set
            {
                _userID = value;
            }
        }

        public string innerMethod
        {
            [DebuggerNonUserCode()]
            get
            {
                return _innerMethod;
            }

            [DebuggerNonUserCode()]
            set
            {
                _innerMethod = value;
            }
        }

        public string eapMethod
        {
            [DebuggerNonUserCode()]
            get
            {
                return _eapMethod;
            }

            [DebuggerNonUserCode()]
            set
            {
                _eapMethod = value;
            }
        }
        public bool goodSet
        {
            [DebuggerNonUserCode()]
            get
            {
                return _goodSet;
            }

            [DebuggerNonUserCode()]
            set
            {
                _goodSet = value;
            }
        }
        /// <summary>
        /// Defaults are assigned before setFromCmd runs, so any field the parse leaves alone keeps
        /// them.
        /// </summary>
        public clsEap(string inCmd)
        {
            _userPW = "Undefined";
            _userID = "Undefined";
            _innerMethod = "MSCHAPV2";
            _eapMethod = "TLS";
            // goodSet starts true and is cleared only if setFromCmd returns false.
            _goodSet = true;
            // true until proven otherwise
            if (!setFromCmd(inCmd))
            {
                goodSet = false;
            }
        }
        public clsEap()
        {
            _userPW = "Undefined";
            _userID = "Undefined";
            _innerMethod = "MSCHAPV2";
            _eapMethod = "TLS";
            _goodSet = true;
            // true until proven otherwise
        }
    }
}
