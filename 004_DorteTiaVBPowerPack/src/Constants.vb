''' <summary>
''' Friend module that exposes one compile-time integer constant to code in this assembly only.
''' </summary>
Friend Module Constants
  Public Const ControlPriority As Integer = 10
End Module
