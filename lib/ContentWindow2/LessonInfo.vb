Imports System.Linq
Imports System.Xml.Linq

Namespace ContentWindow2

    ''' <summary>One exercise of a lesson: Status 0 is not started, 1 started, 2 completed.</summary>
    Public Class ExerciseInfo
        Public Title As String
        Public Score As Integer
        Public TotalScore As Integer
        Public Status As Integer
    End Class

    ''' <summary>
    ''' The lesson a student works on in the content window, as the student reports it:
    ''' &lt;Lesson Title="..."&gt;&lt;Exercise Title="..." Score="3" TotalScore="5" Status="1" /&gt;...&lt;/Lesson&gt;
    ''' </summary>
    Public Class LessonInfo

        Public Title As String
        Public Exercises As ExerciseInfo()

        Public Sub New(ByVal sLessonInfo As String)
            Dim lesson As XElement = XElement.Parse(sLessonInfo)
            Title = CStr(lesson.Attribute("Title"))
            Exercises = lesson.Elements("Exercise").Select(Function(e) New ExerciseInfo With {
                .Title = CStr(e.Attribute("Title")),
                .Score = If(CType(e.Attribute("Score"), Integer?), 0),
                .TotalScore = If(CType(e.Attribute("TotalScore"), Integer?), 0),
                .Status = If(CType(e.Attribute("Status"), Integer?), 0)}).ToArray()
        End Sub

    End Class

End Namespace
