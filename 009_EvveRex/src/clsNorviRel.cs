/*
 * Aggregates one instance of each command-building class, plus seven certificate slots, and turns
 * them into the at+rsi command strings that configure a wireless module and join it to a network.
 * GetRPcmd maps a cmdType value to the matching member's getRPCmd. GetPicJoinString chains those
 * commands into one sequence in a fixed order, chooses the security commands from
 * Join.securityMode, and ends with either a socket open or a socket close. The constructor fills
 * every member with a default object, so callers change settings through the properties before
 * asking for strings.
 */
using Microsoft.VisualBasic;
using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Text;

namespace EvveRex
{
    public class clsNorviRel
    {

        private clsJoin _Join;
        public clsJoin Join
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Join;
            }
            [DebuggerNonUserCode()]
            set
            {
                _Join = value;
            }
        }

        private clsIpConf _IPConf;
        public clsIpConf IPConf
        {
            [DebuggerNonUserCode()]
            get
            {
                return _IPConf;
            }
            [DebuggerNonUserCode()]
            set
            {

                _IPConf = value;
            }
        }
        private clsOperMode _OperMode;
        public clsOperMode OperMode
        {
            [DebuggerNonUserCode()]
            get
            {
                return _OperMode;
            }
            [DebuggerNonUserCode()]
            set
            {
                _OperMode = value;
            }
        }
        private clsAntenna _Antenna;
        public clsAntenna Antenna
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Antenna;
            }

            [DebuggerNonUserCode()]
            set
            {
                _Antenna = value;
            }
        }
        private clsScan _Scan;
        public clsScan Scan
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Scan;
            }
            [DebuggerNonUserCode()]
            set
            {
                _Scan = value;
            }
        }

        private clsSimple _Band;
        public clsSimple Band
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Band;
            }
            [DebuggerNonUserCode()]
            set
            {
                _Band = value;
            }
        }

        private clsSimple _Init;
        public clsSimple Init
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Init;
            }
            [DebuggerNonUserCode()]
            set
            {
                _Init = value;
            }
        }
        private clsTransModeParams _TransModeParams;
        public clsTransModeParams TransModeParams
        {
            [DebuggerNonUserCode()]
            get
            {
                return _TransModeParams;
            }
            [DebuggerNonUserCode()]
            set
            {
                _TransModeParams = value;
            }

        }

        private clsPsk _PSK;
        public clsPsk PSK
        {
            [DebuggerNonUserCode()]
            get
            {
                return _PSK;
            }
            [DebuggerNonUserCode()]
            set
            {
                _PSK = value;
            }
        }
        private clsWepKey _WepKey;
        public clsWepKey WepKey
        {
            [DebuggerNonUserCode()]
            get
            {
                return _WepKey;
            }
            [DebuggerNonUserCode()]
            set
            {
                _WepKey = value;
            }
        }
        private clsEap _Eap;
        public clsEap Eap
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Eap;
            }
            [DebuggerNonUserCode()]
            set
            {
                _Eap = value;
            }
        }
        /// <summary>
        /// The constructor fills slots 1 to 7, which cmdType.cert1 to cert7 use, and leaves slot 0
        /// null.
        /// </summary>
        private clsCert[] _cert;
        /// <summary>
        /// IndexerName exposes the indexer as Cert to languages that call it by name. An index
        /// outside 0 to 7 throws IndexOutOfRangeException.
        /// </summary>
        [IndexerName("Cert")]
        public clsCert this[int idx]
        {
            set
            {
                _cert[idx] = value;
            }
            get
            {
                return _cert[idx];
            }
        }
        private clsTcp _TCP;
        public clsTcp TCP
        {
            [DebuggerNonUserCode()]
            get
            {
                return _TCP;
            }
            [DebuggerNonUserCode()]
            set
            {

                _TCP = value;
            }
        }


        /// <summary>
        /// Builds the full connect sequence in this order: a fixed prefix, opermode, band, init,
        /// antenna, EAP when the security mode is 4 or 5, scan, then PSK for mode 1 or 2 or the WEP
        /// key for mode 3. It then adds join plus a wait, and ipconf. Each command is followed by a
        /// line ending and a marker. The whole text is passed through modRPCmdParser.picConverter
        /// before it is returned.
        /// </summary>
        public string GetPicJoinString(bool bEstablishSocket = true)
        { 
            // short.Parse throws FormatException or OverflowException if the stored RPJOINWAITSECS
            // setting is not a number within short range.
            short sDelaySecs = short.Parse(ZenteBex.lvSysParamUtil.clsSysParamUtil.GetMachineValue("RPJOINWAITSECS", "0"));

            // Caps the wait at 20 so the padding after the join command stays bounded.
            if (sDelaySecs > 20)
            {
                sDelaySecs = (short)20;
            }

            // Produces one \Z\Z pair per second of wait. For 3 seconds, StrDup gives XXX and
            // Replace turns it into \Z\Z\Z\Z\Z\Z, while 0 gives an empty string.
            string strDelaySecsString = Strings.StrDup((int)sDelaySecs, "X").Replace("X", @"\Z\Z");

            var JoinString = new StringBuilder();
            JoinString.AppendFormat(@"\C\B\Z\x1C\D\x1C\D\x1C\D\x1C\uU\M\Z\Z1\Z\Z");

            JoinString.AppendFormat(@"{0}{1}{2}", @"\C" , GetRPcmd(cmdType.opermode) , @"\r\n\o");
            JoinString.AppendFormat("{0}{1}", GetRPcmd(cmdType.band), @"\r\n\o");
            JoinString.AppendFormat("{0}{1}", GetRPcmd(cmdType.init), @"\r\n\o");
            JoinString.AppendFormat("{0}{1}", GetRPcmd(cmdType.antenna), @"\r\n\o");
            // EAP settings are emitted before the scan command, whereas the PSK and WEP keys come
            // after it.
            if (((Join.securityMode == 4) | (Join.securityMode == 5)))
            {
                JoinString.AppendFormat("{0}{1}", GetRPcmd(cmdType.eap), @"\r\n\o");
            }

            JoinString.AppendFormat(@"{0}{1}{2}", @"\C", GetRPcmd(cmdType.scan), @"\r\n\O");
            // At most one of PSK or WEP is added, for modes 1 to 3 only. Every other mode,
            // including 4 and 5, adds neither.
            if (((Join.securityMode == 1) | (Join.securityMode == 2)))
            {
                JoinString.AppendFormat("{0}{1}", GetRPcmd(cmdType.psk), @"\r\n\o");
            }
            else if ((Join.securityMode == 3))
            {
                JoinString.AppendFormat("{0}{1}", GetRPcmd(cmdType.wepkey), @"\r\n\o");
            }

            // The wait padding follows the join command, so it sits between join and ipconf.
            JoinString.AppendFormat(@"{0}{1}{2}{3}", @"\C", GetRPcmd(cmdType.join), @"\r\n\O", strDelaySecsString);



            // When bEstablishSocket is true, TransModeParams is asked for its socket-opening form
            // by passing true. GetRPcmd(cmdType.trans_mode_params) passes false instead.
            if (bEstablishSocket)
            {
                // no close Socket, but will open socket upon Join success
                JoinString.AppendFormat(@"{0}{1}{2}", @"\C", GetRPcmd(cmdType.ipconf), @"\r\n\O");


                // get tcp string with socket to be opened.  
                JoinString.AppendFormat(@"{0}{1}{2}", @"\C", TransModeParams.getRPCmd(true), @"\r\n\T\C");
            }
            else
            {
                // no open socket, and we also close any pending socket...
                JoinString.AppendFormat(@"{0}{1}{2}", @"\C", GetRPcmd(cmdType.ipconf), @"\r\n\K\k");
            }

            return (modRPCmdParser.picConverter(JoinString.ToString()));
        }

        /// <summary>
        /// Dispatches to the member for the requested command. The two query types return fixed
        /// strings, and any unlisted value throws. A member set to null through its property makes
        /// its case throw NullReferenceException.
        /// </summary>
        public string GetRPcmd(cmdType cmd)
        {
            string result;
            cmdType local = cmd;
            switch (local)
            {
                case cmdType.trans_mode_params:
                    result = this.TransModeParams.getRPCmd(false);
                    break;
                case cmdType.opermode:
                    result = this.OperMode.getRPCmd();
                    break;
                case cmdType.band:
                    result = this.Band.getRPCmd();
                    break;
                case cmdType.init:
                    result = this.Init.getRPCmd();
                    break;
                case cmdType.antenna:
                    result = this.Antenna.getRPCmd();
                    break;
                case cmdType.scan:
                    result = this.Scan.getRPCmd();
                    break;
                case cmdType.psk:
                    result = this.PSK.getRPCmd();
                    break;
                case cmdType.wepkey:
                    result = this.WepKey.getRPCmd();
                    break;
                case cmdType.join:
                    result = this.Join.getRPCmd();
                    break;
                case cmdType.ipconf:
                    result = this.IPConf.getRPCmd();
                    break;
                case cmdType.eap:
                    result = this.Eap.getRPCmd();
                    break;
                // cert1 to cert7 read array slots 1 to 7 directly, so each enum number matches its
                // slot index.
                case cmdType.cert1:
                    result = this._cert[1].getRPCmd();
                    break;
                case cmdType.cert2:
                    result = this._cert[2].getRPCmd();
                    break;
                case cmdType.cert3:
                    result = this._cert[3].getRPCmd();
                    break;
                case cmdType.cert4:
                    result = this._cert[4].getRPCmd();
                    break;
                case cmdType.cert5:
                    result = this._cert[5].getRPCmd();
                    break;
                case cmdType.cert6:
                    result = this._cert[6].getRPCmd();
                    break;
                case cmdType.cert7:
                    result = this._cert[7].getRPCmd();
                    break;
                case cmdType.tcp:
                    result = this.TCP.getRPCmd();
                    break;
                case cmdType.mac_q:
                    result = "at+rsi_mac?";
                    break;
                case cmdType.nwparams_q:
                    result = "at+rsi_nwparams?";
                    break;
                default:
                    throw new Exception("Unrecognized cmd type in GetRPCmd()");
            }
            return result;
        }

        /// <summary>
        /// Every property is assigned here, so after construction GetRPcmd and GetPicJoinString
        /// find no null members unless a caller sets one.
        /// </summary>
        public clsNorviRel()
        {
            _cert = new clsCert[8];

            TransModeParams = new clsTransModeParams();
            OperMode = new clsOperMode();
            Band = new clsSimple(cmdType.band);
            Init = new clsSimple(cmdType.init);
            Antenna = new clsAntenna();
            Scan = new clsScan();
            PSK = new clsPsk();
            WepKey = new clsWepKey();
            Join = new clsJoin();
            IPConf = new clsIpConf();
            Eap = new clsEap();
            // The loop starts at 1 and runs through 7, leaving slot 0 empty. The checked addition
            // would throw on overflow, but the count stops at 7.
            int i = 1;

            do
            {
                _cert[i] = new clsCert();
                i = checked(i + 1);
            }
            while (i <= 7);
            TCP = new clsTcp();
        }
    }
}
