''' <summary>
''' How the tutor starts (the TutorLoginMode setting): as the anonymous tutor, or by choosing a
''' tutor and a class in the login window.
''' </summary>
Public Enum TutorLoginModeType
    Anonymous = 0
    Forced = 1
End Enum
