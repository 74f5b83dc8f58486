''' <summary>
''' The item names of a class file (clsClassFileHandler) that are read one by one.
''' </summary>
Public NotInheritable Class ClassFileKeys
    Public NotInheritable Class General
        ''' <summary>The class name, an attribute of the Classroom element.</summary>
        Public Const ClassName As String = "ClassName"
    End Class
End Class
