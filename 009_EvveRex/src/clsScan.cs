/*
 * Holds a channel number and SSID, and renders them as an at+rsi_scan command. clsNorviRel emits
 * this command after the antenna command and any EAP settings. Both constructors set channel 0 and
 * SSID "Undefined".
 */
using System.Diagnostics;
using System.Linq;
using System.Text;

namespace EvveRex
{
    public class clsScan
    {
        private string _SSID;
        private int _channel;
        private bool _goodSet;
        /// <summary>
        /// The order is channel then SSID, and the defaults give at+rsi_scan=0,Undefined.
        /// </summary>
        public string getRPCmd()
        {
            var cmd = new StringBuilder("at+rsi_scan=");
            cmd.Append(_channel).Append(",");
            cmd.Append(_SSID);
            return cmd.ToString();
        }

        public bool setFromCmd(string inCmd)
        {
            return false;
        }

        public string SSID
        {
            [DebuggerNonUserCode()]
            get
            {
                return _SSID;
            }

            [DebuggerNonUserCode()]
            set
            {
                _SSID = value;
            }
        }
        public int channel
        {
            [DebuggerNonUserCode()]
            get
            {
                return _channel;
            }

            [DebuggerNonUserCode()]
            set
            {
                _channel = value;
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
        /// Defaults are assigned first, and goodSet is cleared only if setFromCmd returns false.
        /// </summary>
        public clsScan(string inCmd)
        {
            _SSID = "Undefined";
            _channel = 0;
            _goodSet = true;
            // true until proven otherwise
            if (!setFromCmd(inCmd))
            {
                goodSet = false;
            }
        }
        public clsScan()
        {
            _SSID = "Undefined";
            _channel = 0;
            _goodSet = true;
            // true until proven otherwise
        }
    }
}
