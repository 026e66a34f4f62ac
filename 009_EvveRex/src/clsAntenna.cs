/*
 * Holds the antenna selection and the 2.4 GHz and 5 GHz gain values, and renders them as a single
 * at+rsi_antenna command line. Both constructors read the gains from the machine settings "2GG"
 * and "5GG" and set the selection to 0. clsNorviRel builds one with the parameterless constructor
 * and places its command fourth in the join sequence, after opermode, band and init.
 */
using System.Diagnostics;
using System.Linq;
using System.Text;

namespace EvveRex
{
    public class clsAntenna
    {
        private int _5G_gain;
        private int _2G_gain;
        private int _antSel;
        private bool _goodSet;

        /// <summary>
        /// Joins the selection, the 2.4 GHz gain and the 5 GHz gain in that order, separated by
        /// commas. With selection 0 and both gains at 3, the result is at+rsi_antenna=0,3,3.
        /// </summary>
        public string getRPCmd()
        {
            var cmd = new StringBuilder("at+rsi_antenna=");
            cmd.Append(_antSel).Append(",");
            cmd.Append(_2G_gain).Append(",");
            cmd.Append(_5G_gain);
            return cmd.ToString();
        }

        public bool setFromCmd(string inCmd)
        {
            return false;
        }

        public int fiveGhzGain
        {
            [DebuggerNonUserCode()]
            get
            {
                return _5G_gain;
            }

            [DebuggerNonUserCode()]
            set
            {
                _5G_gain = value;
            }
        }

        public int twoGhzGain
        {
            [DebuggerNonUserCode()]
            get
            {
                return _2G_gain;
            }

            [DebuggerNonUserCode()]
            set
            {
                _2G_gain = value;
            }
        }

        public int antSel
        {
            [DebuggerNonUserCode()]
            get
            {
                return _antSel;
            }

            [DebuggerNonUserCode()]
            set
            {
                _antSel = value;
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

        public clsAntenna(string cmd)
        {
            // int.Parse throws FormatException if the stored setting is not a whole number, so a
            // bad value stops construction.
            _5G_gain = int.Parse(ZenteBex.lvSysParamUtil.clsSysParamUtil.GetMachineValue("5GG", "3"));
            _2G_gain = int.Parse(ZenteBex.lvSysParamUtil.clsSysParamUtil.GetMachineValue("2GG", "3"));
            _antSel = 0;

            if (!setFromCmd(cmd))
            {
                goodSet = false;
            }
        }
        /// <summary>
        /// Takes the same defaults as the string constructor but does not call setFromCmd.
        /// </summary>
        public clsAntenna()
        { 
            _5G_gain = int.Parse(ZenteBex.lvSysParamUtil.clsSysParamUtil.GetMachineValue("5GG", "3"));
            _2G_gain = int.Parse(ZenteBex.lvSysParamUtil.clsSysParamUtil.GetMachineValue("2GG", "3"));
            _antSel = 0;
        }
    }
}
