Imports System.Text.RegularExpressions

Namespace EnvironmentVariableParser

    ''' <summary>Expands the environment variables written as %NAME% in a setting read from the registry.</summary>
    Public Class Parser

        Private Shared ReadOnly VariablePattern As New Regex("%([^%]+)%")

        ''' <summary>
        ''' Each %NAME% becomes the variable's value; a name that is not set stays as written, as
        ''' Windows leaves it. Names match without regard to case, as on Windows.
        ''' </summary>
        Public Function SubstituteEnvironmentVariables(ByVal sText As String) As String
            Dim variables As IDictionary = Environment.GetEnvironmentVariables()
            Return VariablePattern.Replace(sText, Function(m As Match) Lookup(variables, m))
        End Function

        Private Shared Function Lookup(ByVal variables As IDictionary, ByVal m As Match) As String
            Dim sName As String = m.Groups(1).Value
            For Each entry As DictionaryEntry In variables
                If String.Equals(CStr(entry.Key), sName, StringComparison.OrdinalIgnoreCase) Then Return CStr(entry.Value)
            Next
            Return m.Value
        End Function

    End Class

End Namespace
