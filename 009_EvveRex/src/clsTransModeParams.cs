/*
 * Holds the parameters of one AT command and renders them with getRPCmd as a single
 * comma-separated line prefixed "at+rsi_trans_mode_params=". Values are set through the properties
 * after construction, and both constructors set identical defaults. The string form also runs
 * setFromCmd and clears goodSet if it fails. Unless the placeholder is requested, each render
 * calls modRPCmdParser.GetRandomPort, so two renders of the same object can differ in that field.
 */
using System;
using System.Text;

namespace EvveRex
{
    public class clsTransModeParams
    {
        private bool _goodSet;

        /// <summary>
        /// All numeric fields are plain Int32 values with no range checks; getRPCmd prints them in
        /// decimal as they stand.
        /// </summary>
        private Int32 _pktlen;
        private char _escapechar;
        private Int32 _gaptime;
        private Int32 _frametime;
        private Int32 _escapetime;
        private Int32 _ipversion;
        private Int32 _socktype;
        private Int32 _localport;
        private Int32 _serverport;

        private Int32 _serveripv4_3;
        private Int32 _serveripv4_2;
        private Int32 _serveripv4_1;
        private Int32 _serveripv4_0;

        private Int32 _maxcnt;
        private Int32 _tos;

        private Int32 _ssl_enabled;
        private Int32 _ssl_ciphers;

        public string getRPCmd(Boolean bUsePortPlaceholder = false)
        {
            StringBuilder cmdStr = new StringBuilder("at+rsi_trans_mode_params=");
            cmdStr.Append(this.Pktlen).Append(",");
            cmdStr.Append(this.Escapechar).Append(",");
            cmdStr.Append(this.Gaptime).Append(",");
            cmdStr.Append(this.Frametime).Append(",");
            cmdStr.Append(this.Escapetime).Append(",");
            cmdStr.Append(this.Ipversion).Append(",");
            cmdStr.Append(this.Socktype).Append(",");
            // When bUsePortPlaceholder is true, a fixed two-character marker is written in place
            // of a port number. Otherwise a new port is drawn on every call.
            if (bUsePortPlaceholder)
                cmdStr.Append("ÿý").Append(",");
            else
                cmdStr.Append(modRPCmdParser.GetRandomPort()).Append(",");
            cmdStr.Append(this.Serverport).Append(",");
            // The octets are joined with periods, not commas, so the address stays a single field
            // in the comma list.
            cmdStr.Append(this.Serveripv4_3).Append(".");
            cmdStr.Append(this.Serveripv4_2).Append(".");
            cmdStr.Append(this.Serveripv4_1).Append(".");
            cmdStr.Append(this.Serveripv4_0).Append(",");
            cmdStr.Append(this.Maxcnt).Append(",");
            cmdStr.Append(this.Tos).Append(",");
            cmdStr.Append(this.Ssl_enabled).Append(",");
            cmdStr.Append(this.Ssl_ciphers);
            return cmdStr.ToString();
        }
        public bool setFromCmd(string inCmd)
        {
            return false;
        }

        public char Escapechar
        {
            get { return _escapechar; }
            set { _escapechar = value; }
        }
        public Int32 Escapetime
        {
            get { return _escapetime; }
            set { _escapetime = value; }
        }
        public Int32 Frametime
        {
            get { return _frametime; }
            set { _frametime = value; }
        }
        public Int32 Gaptime
        {
            get { return _gaptime; }
            set { _gaptime = value; }
        }
        public bool goodSet
        {
            get { return _goodSet; }
            set { _goodSet = value; }
        }
        public Int32 Ipversion
        {
            get { return _ipversion; }
            set { _ipversion = value; }
        }
        public Int32 Localport
        {
            get { return _localport; }
            set { _localport = value; }
        }
        public Int32 Maxcnt
        {
            get { return _maxcnt; }
            set { _maxcnt = value; }
        }
        public Int32 Pktlen
        {
            get { return _pktlen; }
            set { _pktlen = value; }
        }
        public Int32 Serveripv4_0
        {
            get { return _serveripv4_0; }
            set { _serveripv4_0 = value; }
        }
        public Int32 Serveripv4_1
        {
            get { return _serveripv4_1; }
            set { _serveripv4_1 = value; }
        }
        public Int32 Serveripv4_2
        {
            get { return _serveripv4_2; }
            set { _serveripv4_2 = value; }
        }
        public Int32 Serveripv4_3
        {
            get { return _serveripv4_3; }
            set { _serveripv4_3 = value; }
        }
        public Int32 Serverport
        {
            get { return _serverport; }
            set { _serverport = value; }
        }
        public Int32 Socktype
        {
            get { return _socktype; }
            set { _socktype = value; }
        }
        public Int32 Ssl_ciphers
        {
            get { return _ssl_ciphers; }
            set { _ssl_ciphers = value; }
        }
        public Int32 Ssl_enabled
        {
            get { return _ssl_enabled; }
            set { _ssl_enabled = value; }
        }
        public Int32 Tos
        {
            get { return _tos; }
            set { _tos = value; }
        }

        /// <summary>
        /// Defaults are assigned first, so an object whose setFromCmd fails still renders a
        /// complete command. The parameterless constructor below must keep the same values.
        /// </summary>
        public clsTransModeParams(String cmd)
        {
            _goodSet = true;
            _pktlen = 1024;
            _escapechar = '!';
            _gaptime = 10;
            _frametime = 20;
            _escapetime = 40;
            _ipversion = 4;
            _socktype = 0;
            _localport = 4307;
            _serverport = 4308;
            _serveripv4_3 = 0;
            _serveripv4_2 = 0;
            _serveripv4_1 = 0;
            _serveripv4_0 = 0;
            _maxcnt = 1;
            _tos = 0;
            _ssl_enabled = 0;
            _ssl_ciphers = 0;

            if (!setFromCmd(cmd))
            {
                goodSet = false;
            }
        }
        public clsTransModeParams()
        {
            _goodSet = true;
            _pktlen = 1024;
            _escapechar = '!';
            _gaptime = 10;
            _frametime = 20;
            _escapetime = 40;
            _ipversion = 4;
            _socktype = 0;
            _localport = 4307;
            _serverport = 4308;
            _serveripv4_3 = 0;
            _serveripv4_2 = 0;
            _serveripv4_1 = 0;
            _serveripv4_0 = 0;
            _maxcnt = 1;
            _tos = 0;
            _ssl_enabled = 0;
            _ssl_ciphers = 0;
        }
    }
}
