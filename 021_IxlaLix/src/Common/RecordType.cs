namespace IxlaLix.Common
{
    /// <summary>
    /// Kinds of rows in lsLocks. LockInven is each lock's own row (LockIs, PollTime), RecordType 1.
    /// </summary>
    public enum RecordType : short
    {
        LockInven = 1,
    }
}
