''' <summary>The states GetNetStateFromSn returns (modGlobal.4.vb); only the called one is named.</summary>
Public Enum NetState As Short
    ''' <summary>0: the lock is not reached through a network.</summary>
    State0_LocalNetwork = 0
End Enum
