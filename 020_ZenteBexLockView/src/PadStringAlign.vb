''' <summary>PadString's dir argument (modGlobal.7.vb) by name: 0 pads on the left, as for "05".</summary>
Public Enum AL As Short
    Left = 0
End Enum

''' <summary>PadString's dir argument by name: 1 pads on the right, so the text is left-justified.</summary>
Public Enum Align As Short
    LEFT_JUSTIFY = 1
End Enum
