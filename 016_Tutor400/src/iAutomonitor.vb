''' <summary>
''' Whether the automatic monitoring view is open for the students of this item.
''' </summary>
Public Interface iAutomonitor
    Property AutomonitorView As Boolean
End Interface
