/*
 * Holds the operating mode value and three bitmap fields, and renders them as an at+rsi_opermode
 * command. clsNorviRel places this command first among the commands in its join sequence. Both
 * constructors load the same defaults, which are written in hex. The string constructor then
 * clears goodSet if setFromCmd reports failure.
 */
using System.Diagnostics;
using System.Linq;
using System.Text;

namespace EvveRex
{
    public class clsOperMode
    {
        private int _customBmp;
        private int _tcpBmp;
        private int _wlanBmp;
        private int _modeVal;
        private bool _goodSet;
        /// <summary>
        /// Append writes each int in decimal, in the order mode, wlan, tcp, custom. The hex
        /// defaults therefore appear as at+rsi_opermode=0,64,6,4864, since 0x40 is 64, 0x6 is 6 and
        /// 0x1300 is 4864.
        /// </summary>
        public string getRPCmd()
        {
            var cmd = new StringBuilder("at+rsi_opermode=");
            cmd.Append(_modeVal).Append(",");
            cmd.Append(_wlanBmp).Append(",");
            cmd.Append(_tcpBmp).Append(",");
            cmd.Append(_customBmp);
            return cmd.ToString();
        }

        public bool setFromCmd(string inCmd)
        {
            return false;
        }

        public int customBmp
        {
            [DebuggerNonUserCode()]
            get
            {
                return _customBmp;
            }

            [DebuggerNonUserCode()]
            set
            {
                _customBmp = value;
            }
        }

        public int tcpBmp
        {
            [DebuggerNonUserCode()]
            get
            {
                return _tcpBmp;
            }

            [DebuggerNonUserCode()]
            set
            {
                _tcpBmp = value;
            }
        }
        public int wlanBmp
        {
            [DebuggerNonUserCode()]
            get
            {
                return _wlanBmp;
            }

            [DebuggerNonUserCode()]
            set
            {
                _wlanBmp = value;
            }
        }
        public int modeVal
        {
            [DebuggerNonUserCode()]
            get
            {
                return _modeVal;
            }

            [DebuggerNonUserCode()]
            set
            {
                _modeVal = value;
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
        public clsOperMode(string cmd)
        {
            // These are plain ints, and getRPCmd emits whatever is stored without masking or range
            // checks.
            _customBmp = (int)0x1300;
            _tcpBmp = (int)0x6;
            _wlanBmp = (int)0x40;
            _modeVal = (int)0x0;

            if (!setFromCmd(cmd))
            {
                goodSet = false;
            }
        }
        /// <summary>
        /// Same defaults as the string constructor, but setFromCmd is not called.
        /// </summary>
        public clsOperMode()
        {
            _customBmp = (int)0x1300;
            _tcpBmp = (int)0x6;
            _wlanBmp = (int)0x40;
            _modeVal = (int)0x0;
        }
    }
}
