' Declares an empty public class with no members or behaviour.
Option Explicit On

Public Class zzq
End Class
