' Shows license terms read from a text resource embedded in the running assembly, beside an OK
' button that is created in code. On load the button is styled and placed, the text is loaded and
' the caret is reset to the top. OK closes and disposes the form.
Imports System.IO

Public Class frmLicenseTerms

  Private WithEvents btnOK As New CmdButton.CmdButton

  Private Sub frmLicenseTerms_Load(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles MyBase.Load
    'configure button
    With Me.btnOK
      Me.Controls.Add(Me.btnOK)
      .Parent = Me
      .ButtonImageList = BRAND.ilstButton75_20
      .ButtonText = LOCAL.Text("TEXT_OK", "OK")
      ' Puts the button 15 pixels from the right edge and 10 from the client bottom, so a 400-wide
      ' form and a 75-wide button give x = 310.
      .Location = New Point(Me.Width - .Width - 15, Me.ClientSize.Height - .Height - 10)
      .TabIndex = 0
    End With

    Me.BackColor = BRAND.APPBG_COLOR

    txtTerms.Text = GetObfuscatedResourceString("CustomerLicenseTerms.txt")

    ' Set This so the textbox scrolls to beginning of the text:
    txtTerms.SelectionStart = 0
    txtTerms.SelectionLength = 0
  End Sub

  Private Function GetObfuscatedResource(ByVal a_ResourceName As String) As IO.Stream
    ' Is there a better way hidden in the Obfuscator to retrieve the Assembly name?
    Dim strAllResources() As String = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceNames
    Dim iLoop As Integer
    For iLoop = 0 To strAllResources.Length - 1
      ' Matches by suffix, so any namespace prefix is accepted, and the first match in manifest
      ' order wins.
      If strAllResources(iLoop).EndsWith(a_ResourceName) Then
        Return System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(strAllResources(iLoop))
      End If
    Next
    Return Nothing ' Nothing found!
  End Function
  Private Function GetObfuscatedResourceString(ByVal a_ResourceName As String) As String
    Dim stmResource As IO.Stream
    stmResource = GetObfuscatedResource(a_ResourceName)

    Dim srReader As New StreamReader(stmResource)
    Dim strResult As String
    strResult = srReader.ReadToEnd
    srReader.Close()
    srReader.Dispose()

    Return strResult
  End Function

  Private Sub btnOK_Click(ByVal sender As Object) Handles btnOK.ButtonMouseClick
    Me.Close()
    Me.Dispose(True)
  End Sub

End Class
