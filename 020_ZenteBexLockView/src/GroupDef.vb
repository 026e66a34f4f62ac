' Group definition stored in table GroupDef, keyed by GroupID, with a required name of up to 50
' characters and an integer DTRID.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("GroupDef")>
Public Class GroupDef

    <Key>
    Public Property GroupID As Integer

    <Required, StringLength(50)>
    Public Property GroupName As String

    Public Property DTRID As Integer

End Class
