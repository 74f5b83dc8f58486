''' <summary>
''' The state that the classroom control buttons read and set: how students are being selected and
''' whether their thumbnails show.
''' </summary>
Public Interface iClassRoomControls
    Property StudentSelectionState As BrandPridelio.TutorCommon.StudSelectionState
    Property ThumbNailView As Boolean
End Interface
