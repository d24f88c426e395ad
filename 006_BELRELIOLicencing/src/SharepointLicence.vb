Imports Microsoft.SharePoint.Administration

''' <summary>
''' The licence of a SharePoint farm: kept, with its activation code, in the property bag of the
''' local farm, and validated for each of the farm's web front-end and application servers.
''' </summary>
Public Class SharepointLicence
  Inherits Licence

  Private Const TrialKey As String = "0608AFA4-176B-430B-A4D4-B78D2B0BBD5D"
  Private Const PropertyPrefix As String = "BELRELIO_LICENCE_"

  Sub New(ByVal _ApplicationName As String)
    MyBase.New(_ApplicationName)
    SetTerms()
  End Sub

  Sub New(ByVal _key As String, ByVal _ApplicationName As String)
    MyBase.New(_key, _ApplicationName)
    SetTerms()
  End Sub

  Private Sub SetTerms()
    _TrialKey = TrialKey
    NumberOfMonthsForTrialExpiration = 1
    NumberOfMonthsForSoftwareAssurance = 12
  End Sub

  ''' <summary>Validates the licence with each web front-end and application server of the farm as the principal.</summary>
  Public Sub ValidateForAllServers(ByVal _ApplicationVersion As String)
    Dim validated As Boolean = False
    For Each server As SPServer In SPFarm.Local.Servers
      If server.Role = SPServerRole.WebFrontEnd Or server.Role = SPServerRole.Application Or server.Role = SPServerRole.SingleServer Then
        Validate(ApplicationName, server.Name, _ApplicationVersion)
        validated = True
      End If
    Next
    If Not validated Then Throw New Exception("The farm has no server to validate the licence for")
  End Sub

  Public Overrides Sub Persist()
    Dim farm As SPFarm = SPFarm.Local
    farm.Properties(PropertyPrefix & ApplicationName & "_KEY") = Key
    farm.Properties(PropertyPrefix & ApplicationName) = Serialize()
    farm.Update()
  End Sub

  Public Overrides Function LoadFromPersistedMedium() As Boolean
    Dim farm As SPFarm = SPFarm.Local
    Dim storedKey As String = CStr(farm.Properties(PropertyPrefix & ApplicationName & "_KEY"))
    Dim stored As String = CStr(farm.Properties(PropertyPrefix & ApplicationName))
    If String.IsNullOrEmpty(storedKey) OrElse String.IsNullOrEmpty(stored) Then Return False
    Key = storedKey
    Deserialize(stored)
    Return True
  End Function

End Class
