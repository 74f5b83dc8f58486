' Fixed option strings for video streaming; each array has a companion Stream...Index enum with
' the same member count, so for example StreamVideoQualityIndex.Low = 3 selects "low".
Namespace BrandPridelio.TutorCommon
Public Module Array
    Public StreamVideoInput() As String = {"svideo1", "svideo2", "compo1", "compo2"}
    Public StreamVideoSize() As String = {"D1", "cif", "gcif"}
    Public StreamVideoNorm() As String = {"pal", "ntsc"}
    Public StreamVideoDeinterlace() As String = {"none", "scale", "x"}
    Public StreamVideoQuality() As String = {"best", "high", "medium", "low", "mobile"}
End Module 'End of module array. 
End Namespace
