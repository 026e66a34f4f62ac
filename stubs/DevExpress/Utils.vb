' Stand-in for DevExpress: placeholder
Namespace DevExpress.Utils
End Namespace
