' Opens the shell folder-browse dialog rooted at the Network folder, using the ANSI shell32 entry
' points. It returns the chosen file-system path, or "\\" plus the display name when the choice
' has no such path. It returns an empty string if the Network root cannot be found or the user
' cancels. Both item ID lists the shell hands back are freed before returning.
Option Explicit On

Module modBrowseForNetworkFolder

#Region "Declaration"

    Friend Structure BROWSEINFO
        Dim hOwner As Integer
        Dim pidlRoot As Integer
        Dim pszDisplayName As String
        Dim lpszTitle As String
        Dim ulFlags As Integer
        Dim lpfn As Integer
        Dim lParam As Integer
        Dim iImage As Integer
    End Structure

    Private Declare Function SHGetPathFromIDList Lib "shell32.dll" Alias _
        "SHGetPathFromIDListA" (ByVal pidl As Integer, ByVal pszPath As String) As Integer

    Private Declare Function SHBrowseForFolder Lib "shell32.dll" Alias _
        "SHBrowseForFolderA" (lpBrowseInfo As BROWSEINFO) As Integer

    Private Declare Function SHGetSpecialFolderLocation Lib "shell32.dll" (ByVal hwndOwner As _
    IntPtr, ByVal nFolder As Integer, ByRef pidl As Integer) As Integer

    Private Declare Sub CoTaskMemFree Lib "ole32.dll" (ByVal pv As IntPtr)

    Private Const NOERROR As Integer = 0
    Private Const MAX_PATH As Integer = 260
    Private Const CSIDL_NETWORK As Integer = 18
    Private Const BIF_NONEWFOLDERBUTTON As Integer = 512
    Private Const BIF_NEWDIALOGSTYLE As Integer = &H40
    Private Const BIF_RETURNONLYFSDIRS As Integer = 1

    Public Function GetBrowseNetworkShare(ByVal hwndOwner As Integer, ByVal bNewDialog As Boolean, ByVal bNoNewFolder As Boolean) As String
        Dim bi As BROWSEINFO
        Dim pidl As Integer
        Dim lpBuffer As String = ""

        ' A result of 0 (S_OK) means pidl now holds the Network folder's ID list.
        If SHGetSpecialFolderLocation(hwndOwner, CSIDL_NETWORK, pidl) = NOERROR Then
            With bi
                .hOwner = hwndOwner
                .pidlRoot = pidl
                ' The shell writes the display name into this string, so it is sized to MAX_PATH
                ' first.
                .pszDisplayName = Space$(MAX_PATH)
                .lpszTitle = "Select a network computer or share."
                ' With both options set, the flags are 1 Or &H40 Or 512, which is 577.
                .ulFlags = BIF_RETURNONLYFSDIRS
                If bNewDialog Then
                    .ulFlags = .ulFlags Or BIF_NEWDIALOGSTYLE
                End If
                If bNoNewFolder Then
                    .ulFlags = .ulFlags Or BIF_NONEWFOLDERBUTTON
                End If
            End With

            ' pidl now holds the chosen item, or 0 on cancel. The root list stays in bi.pidlRoot
            ' so it can be freed later.
            pidl = SHBrowseForFolder(bi)

            If pidl <> NOERROR Then
                lpBuffer = Space$(MAX_PATH)
                ' A nonzero result means a file-system path was written. A computer on the network
                ' has none, so its display name is used instead, such as "\\SERVER1".
                If SHGetPathFromIDList(pidl, lpBuffer) <> NOERROR Then
                    lpBuffer = TrimNull(lpBuffer)
                Else
                    lpBuffer = "\\" & TrimNull(bi.pszDisplayName)
                End If
            End If
            ' Freeing a null pointer with CoTaskMemFree does nothing, so a cancel needs no special
            ' case.
            CoTaskMemFree(pidl)
            CoTaskMemFree(bi.pidlRoot)
            Return lpBuffer
        End If
        Return ""

    End Function

    Private Function TrimNull(ByVal startstr As String) As String
        ' InStr is 1-based, so the first pos-1 characters are the text before the first null. A
        ' string with no null keeps its padding spaces.
        Dim pos As Integer = InStr(startstr, vbNullChar)
        If pos > 0 Then
            TrimNull = Left(startstr, pos - 1)
        Else
            TrimNull = startstr
        End If
    End Function

#End Region

End Module
