/*
 * Represents an AT command that either takes no parameter or one integer, chosen by the cmdType
 * passed to the constructor. getRPCmd renders the command, and setFromCmd loads the band value
 * from command text through modRPCmdParser.GetParams. The constructor must set _myType before it
 * calls setFromCmd, because parsing branches on it.
 */
using System;

namespace EvveRex
{
    public class clsSimple
    {
        private bool _goodSet;
        private int _myVal;
        private cmdType _myType;

        public bool goodSet
        {
            get { return _goodSet; }
            set { _goodSet = value; }
        }

        public string getRPCmd()
        {
            string returnCmd;

            // Only band and init are rendered. For example, band with myVal 6 gives
            // "at+rsi_band=6", and any other cmdType throws InvalidCastException.
            switch (_myType)
            {
                case cmdType.band:
                    returnCmd = $"at+rsi_band={_myVal}";
                    break;
                case cmdType.init:
                    returnCmd = "at+rsi_init";
                    break;
                default:
                    throw new System.InvalidCastException("Undefined Simple RP Command Type");
            }

            return returnCmd;
        }

        public bool setFromCmd(string inCmd)
        {
            string myParams = "";
            bool returnValue = false;
            try
            {
                // For init, no parameter is read, so myParams stays empty, _myVal is kept and the
                // call returns true. For band, "at+rsi_band=6\r\n" yields "6", while a non-numeric
                // value makes ToInteger throw and false is returned.
                if (_myType == cmdType.band)
                {
                    myParams = modRPCmdParser.GetParams(inCmd, "at+rsi_band=");
                }

                if (myParams != "")
                    _myVal = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(myParams);

                returnValue = true;
            }
            catch (Exception)
            {
                returnValue = false;
            }
            return returnValue;
        }

        public int myVal
        {
            get { return _myVal; }
            set { _myVal = value; }
        }

        public clsSimple(cmdType myType)
        {
            _goodSet = true;
            _myVal = 0;
            _myType = myType;
        }

        public clsSimple(cmdType myType, string inCmd)
        {
            _goodSet = true;
            _myVal = 0;
            _myType = myType;

            if (!setFromCmd(inCmd))
            {
                goodSet = false;
            }
        }
    }
}
