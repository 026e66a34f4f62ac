/*
 * Describes one certificate slot as a type, a length, a private-key password and the certificate
 * text, and renders it as an at+rsi_cert command. A type of 0 produces a short form with no other
 * fields, and any other type writes all four values. Every constructor starts from type 1, length
 * 0 and "0" for the text fields, with goodSet true. The string constructor then runs setFromCmd
 * and clears goodSet when that reports failure. clsNorviRel keeps seven of these objects in slots
 * 1 to 7.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.Linq;
using System.Text;

namespace EvveRex
{
    public class clsCert
    {
        private int _certLen;
        private string _theCert;
        private string _pkPassword;
        private int _certType;
        private bool _goodSet;
        public int certLen
        {
            [DebuggerNonUserCode()]
            get
            {
                return _certLen;
            }

            [DebuggerNonUserCode()]
            set
            {
                _certLen = value;
            }
        }

        public string theCert
        {
            [DebuggerNonUserCode()]
            get
            {
                return _theCert;
            }

            [DebuggerNonUserCode()]
            set
            {
                _theCert = value;
            }
        }

        public string pkPassword
        {
            [DebuggerNonUserCode()]
            get
            {
                return _pkPassword;
            }

            [DebuggerNonUserCode()]
            set
            {
                _pkPassword = value;
            }
        }

        public int certType
        {
            [DebuggerNonUserCode()]
            get
            {
                return _certType;
            }

            [DebuggerNonUserCode()]
            set
            {
                _certType = value;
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
        /// With type 0 the result is at+rsi_cert=0. With the defaults it is at+rsi_cert=1,0,0,0,
        /// with fields in the order type, length, password, certificate. certLen is written as
        /// stored and is not computed from theCert.
        /// </summary>
        public string getRPCmd()
        {
            var cmd = new StringBuilder("at+rsi_cert=");

            if ((certType == 0))
            {
                cmd.Append("0");
            }
            else
            {
                cmd.Append(certType).Append(",");
                cmd.Append(certLen).Append(",");
                cmd.Append(pkPassword).Append(",");
                cmd.Append(theCert);
            }
            return cmd.ToString();
        }

        /// <summary>
        /// Returns false only when modRPCmdParser.SplitParams throws. The ProjectData calls record
        /// and then clear the Visual Basic error state, so the caught exception does not stay
        /// visible to later Err checks.
        /// </summary>
        public bool setFromCmd(string inCmd)
        {
            bool _rtn = true;
            try
            {
                string[] InStrs = new string[0];
                modRPCmdParser.SplitParams(inCmd, "cert", ref InStrs);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception er = ex;
                _rtn = false;
                ProjectData.ClearProjectError();
            }
            return _rtn;
        }
        /// <summary>
        /// Defaults are assigned before setFromCmd runs, so every field holds a value whatever the
        /// parse does.
        /// </summary>
        public clsCert(string inCmd)
        {
            certLen = 0;
            theCert = "0";
            pkPassword = "0";
            certType = 1;
            goodSet = true;
            // true until proven otherwise
            if (!setFromCmd(inCmd))
            {
                goodSet = false;
            }
        }
        /// <summary>
        /// The defaults are applied first so every field is set, then the requested type replaces
        /// the default type 1.
        /// </summary>
        public clsCert(int thisType)
        {
            certLen = 0;
            theCert = "0";
            pkPassword = "0";
            certType = 1;
            goodSet = true;
            // true until proven otherwise
            certType = thisType;
        }
        public clsCert()
        {
            certLen = 0;
            theCert = "0";
            pkPassword = "0";
            certType = 1;
            goodSet = true;
            // true until proven otherwise
        }
    }
}
