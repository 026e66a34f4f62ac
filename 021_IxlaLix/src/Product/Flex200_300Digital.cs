namespace IxlaLix.Product
{
  public class Flex200_300Digital : Flex200_300
  {
    #region Properties

    override public string Ssn
    {
      get { return "30"; }
    }

    override public string Name
    {
      get { return "Flexline x00 Digital"; }
    }

    override public string NameLabel
    {
      get { return "FLEXLINE DIGITAL"; }
    }

    override public string NameLockEdit
    {
      get { return "F x00 Digital"; }
    }

    override public int LockIndex
    {
      get { return 25; }
    }
    #endregion
  }
}
