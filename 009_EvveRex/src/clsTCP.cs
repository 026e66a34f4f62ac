/*
 * Holds the settings of a TCP socket command and renders them with getRPCmd as one AT command
 * line. The fields are set through the properties after construction, and both constructors fill
 * the same defaults. The string constructor also runs setFromCmd and clears goodSet when it
 * reports failure.
 */
using System.Text;

namespace EvveRex
{
    public class clsTcp
    {
        private string _websockHostName;
        private string _websockResourceName;

        private int _sslCipher;
        private int _sslType;

        private int _tos;
        /// <summary>
        /// Ports and the server address are kept as strings and copied verbatim into the command,
        /// so no numeric or range check is applied to them.
        /// </summary>
        private string _myPort;
        private string _serverPort;
        private string _serverIP;

        private bool _goodSet;

        public string getRPCmd()
        {
            StringBuilder myString = new StringBuilder("at+rsi_tcp=");
            myString.Append(_serverIP).Append(",");
            myString.Append(_serverPort).Append(",");
            myString.Append(_myPort).Append(",");
            myString.Append(_tos).Append(",");
            myString.Append(_sslType).Append(",");
            myString.Append(_sslCipher).Append(",");
            myString.Append(_websockResourceName).Append(",");
            myString.Append(_websockHostName);
            return myString.ToString();
        }

        public bool setFromCmd(string inCmd)
        {
            return false;
        }

        public string websockHostName
        {
            get { return _websockHostName; }
            set { _websockHostName = value; }
        }

        public string websockResourceName
        {
            get { return _websockResourceName; }
            set { _websockResourceName = value; }
        }

        public int sslCipher
        {
            get { return _sslCipher; }
            set { _sslCipher = value; }
        }

        public int sslType
        {
            get { return _sslType; }
            set { _sslType = value; }
        }

        public int tos
        {
            get { return _tos; }
            set { _tos = value; }
        }

        public string myPort
        {
            get { return _myPort; }
            set { _myPort = value; }
        }

        public string serverPort
        {
            get { return _serverPort; }
            set { _serverPort = value; }
        }

        public string serverIP
        {
            get { return _serverIP; }
            set { _serverIP = value; }
        }

        public bool goodSet
        {
            get { return _goodSet; }
            set { _goodSet = value; }
        }

        /// <summary>
        /// Defaults are assigned before setFromCmd runs, so any field it leaves untouched still
        /// holds a usable value.
        /// </summary>
        public clsTcp(string inCmd)
        {
            _sslCipher = 0;
            _sslType = 0;
            _tos = 0;
            _myPort = "50001";
            _serverPort = "4308";
            _serverIP = "0.0.0.0";
            _goodSet = true;

            if (!setFromCmd(inCmd))
            {
                goodSet = false;
            }
        }

        /// <summary>
        /// Repeats the defaults of the string constructor. A change to one set must be mirrored in
        /// the other, or the two forms render different commands.
        /// </summary>
        public clsTcp()
        {
            _sslCipher = 0;
            _sslType = 0;
            _tos = 0;
            _myPort = "50001";
            _serverPort = "4308";
            _serverIP = "0.0.0.0";
            _goodSet = true;
        }
    }
}
