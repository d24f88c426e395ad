Imports BELRELIO.Licencing
Imports Microsoft.SharePoint.Administration

''' <summary>Each test runs on a farm file of its own.</summary>
Public Class LicenceTests
  Implements IDisposable

  ''' <summary>
  ''' Must equal the TrialKey constant in SharepointLicence, because the trial tests build licences
  ''' from it and expect them to be accepted as the trial.
  ''' </summary>
  Private Const TrialKey As String = "0608AFA4-176B-430B-A4D4-B78D2B0BBD5D"
  Private Const AppName As String = "PowerWebForms"
  ''' <summary>
  ''' xUnit builds a new class instance for each test, so every test gets its own farm file name,
  ''' and no test reads properties that another test persisted.
  ''' </summary>
  Private ReadOnly farmFile As String = Path.Combine(Path.GetTempPath(), "licence-farm-" & Guid.NewGuid().ToString("N") & ".xml")

  Public Sub New()
    ' Each SPFarm.Local in the test is expected to resolve to the file named by this process-wide
    ' variable, so it must be set before any licence is built.
    Environment.SetEnvironmentVariable("SHAREPOINT_FARM", farmFile)
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Runs after each test. A test that never persisted anything leaves no file behind, hence the
    ' check.
    If File.Exists(farmFile) Then File.Delete(farmFile)
  End Sub

  <Fact>
  Public Sub TrialActivatedPersistsToTheFarmAndLoadsBackForAMonth()
    Dim trial As New SharepointLicence(TrialKey, AppName)
    trial.ActivateTrial()
    ' Persist writes both of its properties under PropertyPrefix, so finding the prefix in the
    ' file shows that activating the trial reached the farm's property bag.
    Assert.Contains("BELRELIO_LICENCE_", File.ReadAllText(farmFile))

    ' A licence built with the application name alone is expected to come back from the farm as
    ' the trial just stored.
    Dim loaded As New SharepointLicence(AppName)
    Assert.True(loaded.IsTrial)
    ' SetTerms gives a trial one month, so a trial activated today expires on today plus one
    ' month.
    Assert.Equal(Today.AddMonths(1), loaded.Expires)
    loaded.ValidateForAllServers("2.84.0.0")
  End Sub

  <Fact>
  Public Sub AnExpiredTrialOrAWrongCodeIsRefusedForTheFarmsServers()
    Dim trial As New SharepointLicence(TrialKey, AppName)
    trial.ActivateTrial()
    ' The expiry is backdated by one day and persisted again, so the next licence built from the
    ' farm holds an expired trial.
    trial.Expires = Today.AddDays(-1)
    trial.Persist()
    Assert.Contains("trial licence has expired", Assert.Throws(Of Exception)(Sub() Call New SharepointLicence(AppName).ValidateForAllServers("")).Message)

    Dim wrongCode As New SharepointLicence("WRONG-CODE", AppName)
    ' A code that was never stored fails validation. The message names the farm server whose check
    ' failed, as the file's server list gives it.
    Assert.Contains("principal (SPWFE01)", Assert.Throws(Of Exception)(Sub() wrongCode.ValidateForAllServers("")).Message)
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
    ' With neither the key property nor the licence property present, LoadFromPersistedMedium
    ' returns False before setting Key or deserializing anything.
    Assert.False(lic.LoadFromPersistedMedium())
    Assert.False(lic.IsTrial)
    Assert.Throws(Of Exception)(Sub() lic.ValidateForAllServers(""))
  End Sub

End Class
