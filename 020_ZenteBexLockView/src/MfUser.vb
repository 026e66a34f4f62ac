''' <summary>
''' Represents a user in Multi-Factor Security
''' </summary>
Public Structure MfUser
    ''' <summary>
    ''' Value type: copies are independent, and string fields start as Nothing until assigned.
    ''' </summary>
    Dim Pin As String
    Dim DualPin As String
    Dim Type As String
    Dim Supervisor As Boolean
End Structure
