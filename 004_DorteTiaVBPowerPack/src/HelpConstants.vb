''' <summary>
''' The WinHelp commands (Windows API values) that ShowHelp hands on to the .NET Help class.
''' </summary>
Public Enum HelpConstants
    HELP_CONTEXT = 1
    HELP_INDEX = 3
    HELP_CONTENTS = 3
    HELP_CONTEXTPOPUP = 8
    HELP_FINDER = 11
    HELP_KEY = 257
End Enum
