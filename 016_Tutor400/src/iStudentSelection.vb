''' <summary>
''' Holds a selected clsUser and raises events when the selection or its state changes.
''' </summary>
Public Interface iStudentSelection
    Property SelectedStudent As clsUser

    Event SelectedStudentChanged()
    Event StudentSelectionStateChanged()
End Interface
