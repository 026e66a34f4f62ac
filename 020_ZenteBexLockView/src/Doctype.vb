''' <summary>
''' Defines available export formats. 
''' </summary>
''' <remarks>Not maintained</remarks>
<Obsolete("Use Printing/Exporting system instead")>
Public Enum Doctype
    ''' <summary>
    ''' None = 0 is the value of any Doctype variable that was never assigned.
    ''' </summary>
    None = 0
    Text = 1
    Csv = 2
    Xls = 3
End Enum
