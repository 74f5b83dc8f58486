' What the licence service answers: the licences and licence ids (SWIDs) it holds. The tutor asks
' for them through the state manager; nothing here grants a licence.
Namespace Pridelio.Licensing

    ''' <summary>A licence of one product.</summary>
    Public Class License
        Public ProductId As String
        Public ProductCode As String
        Public LicenseName As String
        ''' <summary>The user account the licence is bound to; empty for an unbound token.</summary>
        Public LicenseUser As String
        Public AllowedUsers As Integer
        Public IsTrial As Boolean
        Public IsTimeLimited As Boolean
        Public ExpirationDate As Date
        ''' <summary>The pronunciation client feature the licence enables.</summary>
        Public pronounceClientFeature As String
        ''' <summary>The key that opens the product's content.</summary>
        Public ContentKey As String
    End Class

    ''' <summary>A licence id the service holds, with its seats.</summary>
    Public Class SwidResult
        Public SWID As String
        Public IsTrial As Boolean
        Public ExpireDate As String
        Public TotalLicenseCount As Integer
        Public AvailableLicenseCount As Integer
    End Class

End Namespace

Namespace Pridelio.Licensing.ServerClientCommon

    ''' <summary>The requests to the licence service.</summary>
    Public Enum Command
        ListAvailableSwids
        GetLicense
        ListAvailableSeats
        Release
    End Enum

    ''' <summary>The service's answer to a request, also a student's licence state.</summary>
    Public Enum Result
        UNKNOWN = 0
        Ok = 1
        Succesful = Ok
        ''' <summary>The service holds no licence for the request.</summary>
        NoLicense = 2
    End Enum

End Namespace

Namespace PridelioLicenseCommon

    Public Enum ELicProductId
        ''' <summary>No product chosen: the tutor asks for every licence the service has.</summary>
        AllAvailableProductId = 0
    End Enum

End Namespace
