Imports System.IO
Imports System.Xml.Linq

Namespace CustomActivityLogic

    ''' <summary>An activity defined by a file of its own: its Id and the Name shown in the activity list.</summary>
    Public Class CustomActivity
        Public Id As String
        Public Name As String
    End Class

    Public Module Methods

        ''' <summary>The extension of a custom activity file.</summary>
        Public Const ACTIVITY_FILE_PATTERN As String = "*.activity"

        ''' <summary>
        ''' Reads the custom activities defined in the folder, one per file, each file
        ''' &lt;CustomActivity Id="..." Name="..." /&gt;, in file name order. Nothing when the
        ''' folder does not exist.
        ''' </summary>
        Public Function GetCustomActivitiesList(ByVal sFolder As String) As CustomActivity()
            If Not Directory.Exists(sFolder) Then Return Nothing
            Dim sFiles As String() = Directory.GetFiles(sFolder, ACTIVITY_FILE_PATTERN)
            Array.Sort(sFiles, StringComparer.Ordinal)
            Dim activities As New List(Of CustomActivity)
            For Each sFile As String In sFiles
                Dim definition As XElement = XElement.Load(sFile)
                activities.Add(New CustomActivity With {.Id = CStr(definition.Attribute("Id")), .Name = CStr(definition.Attribute("Name"))})
            Next
            Return activities.ToArray()
        End Function

    End Module

End Namespace
