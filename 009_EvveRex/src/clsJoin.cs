/*
 * Holds the SSID, transmit rate, transmit power and security mode for joining a network, and
 * renders them as an at+rsi_join command. Its securityMode also steers clsNorviRel: mode 1 or 2
 * adds the PSK command, 3 adds the WEP key command, and 4 or 5 adds the EAP command to the join
 * sequence. Both constructors load the same defaults: security mode 0, power 2, rate 0 and SSID
 * "Undefined".
 */
using System.Diagnostics;
using System.Linq;
using System.Text;

namespace EvveRex
{
    public class clsJoin
    {
        private int _securityMode;
        private int _txPower;
        private int _txRate;
        private string _sSID;
        private bool _goodSet;

        /// <summary>
        /// The order is SSID, rate, power, security mode, and the defaults give
        /// at+rsi_join=Undefined,0,2,0.
        /// </summary>
        public string getRPCmd()
        {
            var cmd = new StringBuilder("at+rsi_join=");
            cmd.Append(_sSID).Append(",");
            cmd.Append(_txRate).Append(",");
            cmd.Append(_txPower).Append(",");
            cmd.Append(_securityMode);
            return cmd.ToString();
        }

        public bool setFromCmd(string inCmd)
        {
            return false;
        }

        public int securityMode
        {
            [DebuggerNonUserCode()]
            get
            {
                return _securityMode;
            }

            [DebuggerNonUserCode()]
            set
            {
                _securityMode = value;
            }
        }

        public int txPower
        {
            [DebuggerNonUserCode()]
            get
            {
                return _txPower;
            }

            [DebuggerNonUserCode()]
            set
            {
                _txPower = value;
            }
        }

        public int txRate
        {
            [DebuggerNonUserCode()]
            get
            {
                return _txRate;
            }

            [DebuggerNonUserCode()]
            set
            {
                _txRate = value;
            }
        }

        public string SSID
        {
            [DebuggerNonUserCode()]
            get
            {
                return _sSID;
            }

            [DebuggerNonUserCode()]
            set
            {
                _sSID = value;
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
        /// Defaults are assigned before setFromCmd runs, and goodSet starts true and is cleared
        /// only if that call returns false.
        /// </summary>
        public clsJoin(string inCmd)
        {
            _securityMode = 0;
            _txPower = 2;
            _txRate = 0;
            _sSID = "Undefined";
            _goodSet = true;
            // true until proven otherwise
            if (!setFromCmd(inCmd))
            {
                goodSet = false;
            }
        }
        public clsJoin()
        {
            _securityMode = 0;
            _txPower = 2;
            _txRate = 0;
            _sSID = "Undefined";
            _goodSet = true;
        }

    }
}
