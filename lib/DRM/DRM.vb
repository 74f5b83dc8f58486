Imports System.IO
Imports System.Linq
Imports Pridelio.Licensing

' The content licences (DRM) of this machine. No licence store can be had here: every lookup
' finds no licence.
Namespace DRM

    Public Module LicenseHelper

        ''' <summary>The licences held for the given product codes: none can be found.</summary>
        Public Function GetLicenses(ByVal productCodes As String()) As License()
            Return New License() {}
        End Function

        ''' <summary>The content keys of those licences whose product is one of the given codes.</summary>
        Public Function GetContentKeys(ByVal licenses As License(), ByVal productCodes As String()) As String()
            If licenses Is Nothing Then Return New String() {}
            Return licenses.Where(Function(l) productCodes.Contains(l.ProductId) AndAlso Not String.IsNullOrEmpty(l.ContentKey)) _
                           .Select(Function(l) l.ContentKey).ToArray()
        End Function

        ''' <summary>True when a licence is a token not yet bound to a user account.</summary>
        Public Function IsUnboundTokensPresent(ByVal licenses As License()) As Boolean
            Return licenses IsNot Nothing AndAlso licenses.Any(Function(l) String.IsNullOrEmpty(l.LicenseUser))
        End Function

    End Module

    Public Module Common

        ''' <summary>The content library folder, with a closing separator.</summary>
        Public Function GetContentLocation() As String
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pridelio", "Content") & Path.DirectorySeparatorChar
        End Function

    End Module

End Namespace
