namespace IxlaLix.Product
{
    public class Flex150Digital : Flex150
    { 
        #region Properties

        override public string Ssn
        {
            get { return "40"; }
        }

        override public string Name
        {
            get { return "Flexline 150 Digital"; }
        }

        override public string NameLabel
        {
            get { return "FLEXLINE DIGITAL"; }
        }

        override public string NameLockEdit
        {
            get { return "F 150 Digital"; }
        }

        override public string NameLatchType
        {
            get { return "DC-1"; }
        }

        override public int LockIndex
        {
            get { return 22; }
        }
        #endregion
    }
}
