''' <summary>Block types of a classic lock's data pages, as placeDataBlocks writes them.</summary>
Public Enum FBT As Byte
    MSGTEXT = &H20
    MSGDATE = &H21
End Enum

''' <summary>Classes of a new lock's pages: the page id's bits 16-23 (pageType.pageClass).</summary>
Public Enum pageTypes
    memBlock = 0
    sysPage = &H10000
    dataPage = &H20000
    logPage = &H40000
    otherPage = &H50000
End Enum
