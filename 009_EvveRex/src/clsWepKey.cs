/*
 * Holds a key index and four key strings and renders them with getRPCmd as one AT command. The
 * string constructor sets the same defaults as the parameterless one, then runs setFromCmd and
 * clears goodSet when it reports failure.
 */
using System;
using System.Text;

namespace EvveRex
{
    public class clsWepKey
    {
        private String _key4;
        private String _key3;
        private String _key2;
        private String _key1;
        /// <summary>
        /// Printed as it stands, with nothing tying it to the number of keys.
        /// </summary>
        private Int32 _keyIdx;

        private bool _goodSet;

        /// <summary>
        /// Writes the index, then key1 through key4, all comma-separated. With the defaults this
        /// gives "at+rsi_wepkey=0,0,0,0,0", and a key set to null is appended as nothing, which
        /// leaves an empty field between commas.
        /// </summary>
        public string getRPCmd()
        {
            StringBuilder cmdStr = new StringBuilder("at+rsi_wepkey=");
            cmdStr.Append(this._keyIdx).Append(",");
            cmdStr.Append(this._key1).Append(",");
            cmdStr.Append(this._key2).Append(",");
            cmdStr.Append(this._key3).Append(",");
            cmdStr.Append(this._key4);
            return cmdStr.ToString();
        }

        public bool setFromCmd(string inCmd)
        {
            return false;
        }

        public string key4
        {
            get { return _key4; }
            set { _key4 = value; }
        }
        public string key3
        {
            get { return _key3; }
            set { _key3 = value; }
        }
        public string key2
        {
            get { return _key2; }
            set { _key2 = value; }
        }
        public string key1
        {
            get { return _key1; }
            set { _key1 = value; }
        }
        public Int32 keyIdx
        {
            get { return _keyIdx; }
            set { _keyIdx = value; }
        }
        public bool goodSet
        {
            get { return _goodSet; }
            set { _goodSet = value; }
        }

        public clsWepKey(String inCmd)
        {
            _key4 = "0";
            _key3 = "0";
            _key2 = "0";
            _key1 = "0";
            _keyIdx = 0;
            _goodSet = true;

            if (!setFromCmd(inCmd))
            {
                goodSet = false;
            }
        }

        public clsWepKey()
        {
            _key4 = "0";
            _key3 = "0";
            _key2 = "0";
            _key1 = "0";
            _keyIdx = 0;
            _goodSet = true;
        }
    }
}
