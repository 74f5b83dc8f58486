Namespace InterpretingControl

    ''' <summary>
    ''' A student's role in conference interpreting, published as the student's STS/Role
    ''' property. rInterpreter is an alias of Interpreter.
    ''' </summary>
    Public Enum Role
        None = 0
        Interpreter = 1
        rInterpreter = Interpreter
        [Delegate] = 2
        Audience = 3
        Observer = 4
    End Enum

End Namespace
