' Stand-in for the COM Scripting runtime, which no registry serves and Mono cannot create: only the classes the program constructs.
Namespace Global.Scripting

    Public Class FileSystemObject
    End Class

    Public Class FileSystemObjectClass
        Inherits FileSystemObject
    End Class

End Namespace
