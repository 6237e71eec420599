Imports System.IO
Imports Xunit

Public Class LicenceTests
    Private Const App As String = "LicTestApp"
    ''' <summary>
    ''' The licence file lives in the temp folder. Each test deletes it in its Finally block, so no
    ''' test sees one left by another.
    ''' </summary>
    Private ReadOnly LicPath As String = Path.Combine(Path.GetTempPath(), App & ".lic")
    ' Where CRegistry keeps its file marker (System32 on Windows; "\<name>" under Mono).
    Private ReadOnly MarkerPath As String = Environment.SystemDirectory & "\" & App & "CoreSystem.dll"

    <Fact>
    Public Sub NoLicenceNoMarkersStartsTrial()
        ' Removing any licence file first makes this a start with neither a licence nor a marker.
        ' The expected 3 is what CheckLicence returns in that case. The cleanup also deletes the
        ' marker, so later tests start without one.
        File.Delete(LicPath)
        Try
            Assert.Equal(3, New LicencingFile.Licence(LicPath).CheckLicence(App))
        Finally
            File.Delete(LicPath)
            File.Delete(MarkerPath)
        End Try
    End Sub

    <Fact>
    Public Sub EndedTrialMarkerRefuses()
        File.Delete(LicPath)
        Try
            ' SaveSecondSetting writes the marker under the same name that MarkerPath points to.
            ' With "ended" in it, CheckLicence must give -1 and raise StartTrailPeriod with a
            ' message, which the handler captures.
            Assert.True(LicencingFile.CRegistry.SaveSecondSetting(App & "CoreSystem.dll", "ended"))
            Dim Lic As New LicencingFile.Licence(LicPath)
            Dim Message As String = Nothing
            AddHandler Lic.StartTrailPeriod, Sub(m) Message = m
            Assert.Equal(-1, Lic.CheckLicence(App))
            Assert.NotNull(Message)
        Finally
            File.Delete(LicPath)
            File.Delete(MarkerPath)
        End Try
    End Sub

    <Fact>
    Public Sub CorruptedLicenceRefuses()
        ' A licence encrypted with Licence.Password but carrying "-1" is only required to give
        ' zero or less, not one exact code.
        File.WriteAllText(LicPath, New EncryptDecrypt.DataHasherClass().strEncrypt_String("-1|" & App & "|3", LicencingFile.Licence.Password))
        Try
            Assert.True(New LicencingFile.Licence(LicPath).CheckLicence(App) <= 0)
        Finally
            File.Delete(LicPath)
            File.Delete(MarkerPath)
        End Try
    End Sub
End Class
