/*
 * Holds the DHCP mode and the static IP, subnet and gateway strings, and renders them as an
 * at+rsi_ipconf command. clsNorviRel emits this command after the join command and its wait. It
 * follows it with either a socket-opening TCP command or a socket-closing suffix, depending on
 * bEstablishSocket. Both constructors set DHCP mode 1 and "0" for the three addresses.
 */
using System.Diagnostics;
using System.Linq;
using System.Text;

namespace EvveRex
{
    public class clsIpConf
    {
        private string _gateway;
        private string _subnet;
        private string _iP;
        private int _dhcpMode;
        private bool _goodSet;

        /// <summary>
        /// The order is mode, IP, subnet, gateway, and the defaults give at+rsi_ipconf=1,0,0,0. The
        /// address strings are appended as stored, with no format check.
        /// </summary>
        public string getRPCmd()
        {
            var cmd = new StringBuilder("at+rsi_ipconf=");
            cmd.Append(_dhcpMode).Append(",");
            cmd.Append(_iP).Append(",");
            cmd.Append(_subnet).Append(",");
            cmd.Append(_gateway);
            return cmd.ToString();
        }

        public bool setFromCmd(string inCmd)
        {
            return false;
        }

        public string gateway
        {
            [DebuggerNonUserCode()]
            get
            {
                return _gateway;
            }

            [DebuggerNonUserCode()]
            set
            {
                _gateway = value;
            }
        }

        public string subnet
        {
            [DebuggerNonUserCode()]
            get
            {
                return _subnet;
            }

            [DebuggerNonUserCode()]
            set
            {
                _subnet = value;
            }
        }

        public string IP
        {
            [DebuggerNonUserCode()]
            get
            {
                return _iP;
            }

            [DebuggerNonUserCode()]
            set
            {
                _iP = value;
            }
        }

        public int dhcpMode
        {
            [DebuggerNonUserCode()]
            get
            {
                return _dhcpMode;
            }

            [DebuggerNonUserCode()]
            set
            {
                _dhcpMode = value;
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
        /// Defaults are set first, and goodSet starts true and is cleared only if setFromCmd
        /// returns false.
        /// </summary>
        public clsIpConf(string inCmd)
        {
            _gateway = "0";
            _subnet = "0";
            _iP = "0";
            _dhcpMode = 1;
            _goodSet = true;
            // true until proven otherwise
            if (!setFromCmd(inCmd))
            {
                goodSet = false;
            }
        }
        public clsIpConf()
        {
            _gateway = "0";
            _subnet = "0";
            _iP = "0";
            _dhcpMode = 1;
            _goodSet = true;
            // true until proven otherwise
        }
    }
}
