/*
 * Holds a pre-shared key, its key type and the SSID, and renders them as an at+rsi_psk command.
 * clsNorviRel sends this command after scan when Join.securityMode is 1 or 2. getRPCmd can change
 * keyType as a side effect, so the property may read differently after a command has been built.
 */
using System.Diagnostics;
using System.Linq;
using System.Text;

namespace EvveRex
{
    public class clsPsk
    {
        private string _sSID;
        private string _theKey;
        private int _keyType;
        private bool _goodSet;
        /// <summary>
        /// A 64-character key forces type 2 before output, and type 4 inserts the key length before
        /// the key. For example, key abc with type 1 and SSID net gives at+rsi_psk=1,abc,net, and
        /// with type 4 it gives at+rsi_psk=4,3,abc,net.
        /// </summary>
        public string getRPCmd()
        {
            var cmd = new StringBuilder("at+rsi_psk=");
            // Throws NullReferenceException if theKey has been set to null.
            if (_theKey.Length == 64)
            {
                _keyType = 2;
            }

            cmd.Append(_keyType).Append(",");

            // This test reads keyType after the 64-character override, so a 64-character key never
            // takes the type 4 length branch.
            if ((keyType == 4))
            {
                cmd.Append(_theKey.Length.ToString()).Append(",");
            }

            cmd.Append(_theKey).Append(",");
            cmd.Append(_sSID);
            return cmd.ToString();
        }

        public bool setFromCmd(string inCmd)
        {
            return false;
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

        public string theKey
        {
            [DebuggerNonUserCode()]
            get
            {
                return _theKey;
            }

            [DebuggerNonUserCode()]
            set
            {
                _theKey = value;
            }
        }

        public int keyType
        {
            [DebuggerNonUserCode()]
            get
            {
                return _keyType;
            }

            [DebuggerNonUserCode()]
            set
            {
                _keyType = value;
            }
        }


        /// <summary>
        /// Defaults are assigned before setFromCmd runs, and goodSet is cleared if that call
        /// returns false.
        /// </summary>
        public clsPsk(string inCmd)
        {
            _sSID = "";
            _theKey = "Undefined";
            _keyType = 1;
            _goodSet = true;
            // true until proven otherwise
            if (!setFromCmd(inCmd))
            {
                goodSet = false;
            }
        }
        public clsPsk()
        {
            _sSID = "";
            _theKey = "Undefined";
            _keyType = 1;
            _goodSet = true;
            // true until proven otherwise
            goodSet = false;
        }
    }
}
