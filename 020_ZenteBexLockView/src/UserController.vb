Partial Public NotInheritable Class UserController
End Class
