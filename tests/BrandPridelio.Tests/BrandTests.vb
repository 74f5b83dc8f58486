' The brands as Tutor400 reaches them through BrandCommon: each loads its pictures and values, picks the
' session picture by connection type, and CurrentBrand names products and DSLL modules.
Imports BrandPridelio
Imports BrandPridelio.TutorCommon

Public Class BrandTests

    Public Shared ReadOnly Property Brands() As IEnumerable(Of Object())
        Get
            Return {New Object() {"frmBrand", "PRIDELIO"}, New Object() {"frmBrandFTE", "Northwind Learning"}, New Object() {"frmBrandSVA", "ExampleCompany"}}
        End Get
    End Property

    Private Shared Function NewBrand(ByVal sForm As String) As BrandCommon
        Return CType(Activator.CreateInstance(GetType(BrandCommon).Assembly.GetType("BrandPridelio." & sForm)), BrandCommon)
    End Function

    <Theory, MemberData(NameOf(Brands))>
    Public Sub EachBrandLoadsItsPicturesAndValues(ByVal sForm As String, ByVal sCompany As String)
        Dim oBrand As BrandCommon = NewBrand(sForm)
        Try
            Assert.Equal(sCompany, oBrand.THISCOMPANY_NAME)
            Assert.Equal(New Size(150, 20), oBrand.ilstButton150_20.ImageSize)
            Assert.Equal(New Size(150, 20), oBrand.ilstButton150_20_STS.ImageSize)
            Assert.True(oBrand.ilstButtonIcons.Images.Count > 94)
            Assert.NotNull(oBrand.CurrentBrand.AppLogoImage())
            Assert.NotNull(oBrand.GetStudPicture(3))
            Assert.False(String.IsNullOrEmpty(oBrand.LICENSEACTIVATION_EXE))
        Finally
            CType(oBrand, IDisposable).Dispose()
        End Try
    End Sub

    ''' <summary>LAN picks the standard list, N810 its own; any other type or index gives Nothing.</summary>
    <Theory, MemberData(NameOf(Brands))>
    Public Sub SessionPictureFollowsTheConnectionType(ByVal sForm As String, ByVal sCompany As String)
        Dim oBrand As BrandCommon = NewBrand(sForm)
        Try
            oBrand.ilstStudSessionIcons = ThreeImages(20)
            oBrand.ilstStudSessionIconsN810 = ThreeImages(30)
            Assert.Equal(New Size(20, 20), oBrand.GetStudSessionPicture(StudentConnectionType.NORMAL_WINDOWS, 2).Size)
            Assert.Equal(New Size(30, 30), oBrand.GetStudSessionPicture(StudentConnectionType.N810, 2).Size)
            Assert.Null(oBrand.GetStudSessionPicture(CType(2, StudentConnectionType), 0))
            Assert.Null(oBrand.GetStudSessionPicture(StudentConnectionType.LAN, 3))
            Assert.Null(oBrand.GetStudPicture(-1))
        Finally
            CType(oBrand, IDisposable).Dispose()
        End Try
    End Sub

    Private Shared Function ThreeImages(ByVal iSize As Integer) As ImageList
        Dim oList As New ImageList With {.ImageSize = New Size(iSize, iSize)}
        For i As Integer = 1 To 3
            oList.Images.Add(New Bitmap(iSize, iSize))
        Next
        Return oList
    End Function

    <Fact>
    Public Sub ProductNumbersNameTheProductAndOthersLeaveItAlone()
        Using oCurrent As New CurrentBrand
            oCurrent.UpdateProductNames(94)
            Assert.Equal("Study - Tutor", oCurrent.THISAPPLICATION_NAME)
            Assert.Equal("", oCurrent.THISAPP_TYPE)
            oCurrent.UpdateProductNames(92)
            Assert.Equal("Study 1200 - Tutor", oCurrent.THISAPPLICATION_NAME)
            Assert.Equal("STUDY1200_TUTOR", oCurrent.THISAPP_TYPE)
            oCurrent.UpdateProductNames(94)
            Assert.Equal("Study 1200", oCurrent.THISAPPLICATION_NUMBER)
            Assert.Equal("Gruppenmodul", oCurrent.GetDSLLModuleName(GUICommon.Enums.ModuleTypesDSLL.GLM))
            Assert.Equal("Digitales Sprach- und Lernlabor", oCurrent.GetDSLLModuleName(CType(99, GUICommon.Enums.ModuleTypesDSLL)))
            Assert.NotNull(oCurrent.GetMinMaxCloseImage(0))
            Assert.Null(oCurrent.GetMinMaxCloseImage(-1))
        End Using
    End Sub

End Class
