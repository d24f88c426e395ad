Imports BELRELIO.Licencing
Imports Microsoft.SharePoint.Administration

''' <summary>Each test runs on a farm file of its own.</summary>
Public Class LicenceTests
  Implements IDisposable

  Private Const TrialKey As String = "0608AFA4-176B-430B-A4D4-B78D2B0BBD5D"
  Private Const AppName As String = "PowerWebForms"
  Private ReadOnly farmFile As String = Path.Combine(Path.GetTempPath(), "licence-farm-" & Guid.NewGuid().ToString("N") & ".xml")

  Public Sub New()
    Environment.SetEnvironmentVariable("SHAREPOINT_FARM", farmFile)
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    If File.Exists(farmFile) Then File.Delete(farmFile)
  End Sub

  ''' <summary>A licence as a vendor would issue it, for the farm's servers; the tests only see it refused.</summary>
  Private Function IssuedLicence(issued As Date, expires As Date, version As String, ParamArray principals() As String) As SharepointLicence
    Dim lic As New SharepointLicence("TEST-CODE", AppName)
    lic.Issued = issued
    lic.Expires = expires
    lic.ApplicationVersion = version
    For Each p In principals
      lic.AddPrincipalName(p.ToLower)
    Next
    Return lic
  End Function

  <Fact>
  Public Sub TrialActivatedPersistsToTheFarmAndLoadsBackForAMonth()
    Dim trial As New SharepointLicence(TrialKey, AppName)
    trial.ActivateTrial()
    Assert.Contains("BELRELIO_LICENCE_", File.ReadAllText(farmFile))

    Dim loaded As New SharepointLicence(AppName)
    Assert.True(loaded.IsTrial)
    Assert.Equal(Today.AddMonths(1), loaded.Expires)
    loaded.ValidateForAllServers("2.84.0.0")
  End Sub

  <Fact>
  Public Sub SerializeThenDeserializeKeepsTheFields()
    Dim lic = IssuedLicence(New Date(2024, 3, 5), New Date(2031, 7, 9), "2.84.0.0", "SPWFE01")
    lic.MaxUserCount = 25
    Dim copy As New SharepointLicence("TEST-CODE", AppName)
    copy.Deserialize(lic.Serialize())
    Assert.Equal(New Date(2024, 3, 5), copy.Issued)
    Assert.Equal(New Date(2031, 7, 9), copy.Expires)
    Assert.Equal("2.84.0.0", copy.ApplicationVersion)
    Assert.Equal(25, copy.MaxUserCount)
    Assert.True(copy.MatchPrincipalName("SPWFE01"))
    Assert.False(copy.MatchPrincipalName("OTHER"))
  End Sub

  <Fact>
  Public Sub ValidationRefusals()
    Dim farmServers = IssuedLicence(Today, Today.AddYears(1), "2.0.0.0", "SPWFE01", "SPAPP01")

    Dim expired = IssuedLicence(Today.AddYears(-2), Today.AddDays(-1), "2.0.0.0", "SPWFE01", "SPAPP01")
    Assert.Contains("expired", Assert.Throws(Of Exception)(Sub() expired.ValidateForAllServers("")).Message)

    Dim oneServer = IssuedLicence(Today, Today.AddYears(1), "2.0.0.0", "SPWFE01")
    Assert.Contains("SPAPP01", Assert.Throws(Of Exception)(Sub() oneServer.ValidateForAllServers("")).Message)

    Assert.Contains("application version", Assert.Throws(Of Exception)(Sub() farmServers.ValidateForAllServers("3.0.0.0")).Message)
    Assert.Contains("application name", Assert.Throws(Of Exception)(Sub() farmServers.Validate("OtherApp", "SPWFE01", "")).Message)

    Dim other As New SharepointLicence("TEST-CODE", "OtherApp")
    Assert.Contains("application name", Assert.Throws(Of Exception)(Sub() other.Deserialize(farmServers.Serialize())).Message)
  End Sub

  <Fact>
  Public Sub NoUpgradeAfterSoftwareAssuranceEnds()
    IssuedLicence(Today.AddMonths(-6), Today.AddYears(1), "2.0.0.0").ValidateSoftwareAssurance("3.0.0.0")
    Dim old = IssuedLicence(Today.AddMonths(-13), Today.AddYears(1), "2.0.0.0")
    old.ValidateSoftwareAssurance("2.0.0.0")
    Assert.Contains("upgrading", Assert.Throws(Of Exception)(Sub() old.ValidateSoftwareAssurance("3.0.0.0")).Message)
  End Sub

  <Fact>
  Public Sub EmptyKeyOrApplicationNameIsRefused()
    Assert.Throws(Of Exception)(Function() New SharepointLicence("", AppName))
    Assert.Throws(Of Exception)(Function() New SharepointLicence(TrialKey, ""))
    Assert.Throws(Of Exception)(Function() New SharepointLicence(""))
  End Sub

  <Fact>
  Public Sub AFarmWithNothingStoredLoadsNothingAndDoesNotValidate()
    Dim lic As New SharepointLicence(AppName)
    Assert.False(lic.LoadFromPersistedMedium())
    Assert.False(lic.IsTrial)
    Assert.Throws(Of Exception)(Sub() lic.ValidateForAllServers(""))
  End Sub

End Class
