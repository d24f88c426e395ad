          Imports System.IO.Compression
Imports System.Text
          Imports System.Xml
          Imports System.Security.Cryptography
''' <summary>
''' Storage is left to subclasses through Persist and LoadFromPersistedMedium. The one-argument
''' constructor calls LoadFromPersistedMedium while the base part is still being built, so an
''' override runs before the subclass's own field initializers and constructor body.
''' </summary>
Public MustInherit Class Licence
  Public Property Key As String = ""
  Public Property ApplicationName As String = ""
  Public Property Expires As Date
  Public Property Issued As Date
  Public Property ApplicationVersion As String
  Public Property MaxUserCount As Integer = 0
  ''' <summary>
  ''' Trial status is just string equality between Key and the _TrialKey that a subclass assigns.
  ''' Several checks below return early for a trial licence.
  ''' </summary>
  Public ReadOnly Property IsTrial As Boolean
    Get
      Return Me._TrialKey = Key
    End Get
  End Property

  ''' <summary>
  ''' Holds hashes of principal names, not the names themselves. Each hash input includes Key, so
  ''' entries only match while Key is unchanged.
  ''' </summary>
  Private EncryptedPrincipalNames As New List(Of String)
  ''' <summary>
  ''' Declared without an As clause, so it returns the list count typed as Object.
  ''' </summary>
  Public ReadOnly Property PrincipalCount
    Get
      Return EncryptedPrincipalNames.Count
    End Get
  End Property

  Protected _TrialKey As String = ""
  ''' <summary>
  ''' Months added to Today when ActivateTrial starts a new trial.
  ''' </summary>
  Protected NumberOfMonthsForTrialExpiration As Integer = 0
  ''' <summary>
  ''' Assurance window in months counted from Issued. Zero or less turns off the check in
  ''' ValidateSoftwareAssurance.
  ''' </summary>
  Protected NumberOfMonthsForSoftwareAssurance As Integer = 0

  ''' <summary>
  ''' Loads any stored licence right away and ignores the Boolean result, so when nothing is stored
  ''' the properties keep their defaults.
  ''' </summary>
  Sub New(ByVal _ApplicationName As String)
    If String.IsNullOrEmpty(_ApplicationName) Then
      Throw New Exception("Application Name cannot be empty")
    End If
    Me.ApplicationName = _ApplicationName
    LoadFromPersistedMedium()
  End Sub

  ''' <summary>
  ''' Sets Key without loading anything. Key must be in place before principals are added or the
  ''' licence is serialized, since every hash and encryption key below is derived from it.
  ''' </summary>
  Sub New(ByVal _key As String, ByVal _ApplicationName As String)
    If String.IsNullOrEmpty(_key) Then Throw New Exception("Activation Code cannot be empty")
    If String.IsNullOrEmpty(_ApplicationName) Then Throw New Exception("Application Name cannot be empty")
    Me.Key = _key
    Me.ApplicationName = _ApplicationName
  End Sub

  ''' <summary>
  ''' A trial licence accepts any non-empty principal. Otherwise the candidate is lowercased, hashed
  ''' with the same prefix and Key, and compared with each stored entry.
  ''' </summary>
  Public Function MatchPrincipalName(ByVal PrincipalName As String) As Boolean
    If String.IsNullOrEmpty(Key) Then Return False
    If String.IsNullOrEmpty(PrincipalName) Then Return False

    If Me.IsTrial Then Return True
    PrincipalName = PrincipalName.ToLower
    For Each s As String In EncryptedPrincipalNames
      If Utils.Md5Hash("BELRELIOPrincipal" & Key & PrincipalName) = s Then
        Return True
      End If
    Next
    Return False
  End Function

  ''' <summary>
  ''' Hashes the name exactly as passed, while MatchPrincipalName lowercases before hashing, so a
  ''' match depends on the name having been added in lower case.
  ''' </summary>
  Public Sub AddPrincipalName(ByVal PrincipalName As String)
    EncryptedPrincipalNames.Add(Utils.Md5Hash("BELRELIOPrincipal" & Key & PrincipalName))
  End Sub

  ''' <summary>
  ''' Dates, the user count and the whole XML text are each protected with Key plus a different
  ''' fixed prefix, so Deserialize must run with the same Key. Principal entries are written already
  ''' hashed.
  ''' </summary>
  Public Function Serialize() As String
    Dim buffer As New System.Text.StringBuilder

    buffer.Append("<BELRELIO_LICENCE>")
    buffer.Append("<APPLICATION_NAME>" & ApplicationName & "</APPLICATION_NAME>")
    buffer.Append("<EXPIRES>" & Utils.EncryptDate_MD5(Expires, "BELRELIODate" & Key) & "</EXPIRES>")
    buffer.Append("<ISSUED>" & Utils.EncryptDate_MD5(Issued, "BELRELIODate" & Key) & "</ISSUED>")
    buffer.Append("<APPLICATION_VERSION>" & ApplicationVersion & "</APPLICATION_VERSION>")
    buffer.Append("<PRINCIPALS>") 'Licence holding company institutions
    For Each s As String In EncryptedPrincipalNames
      buffer.Append("<PRINCIPAL>" & s & "</PRINCIPAL>")
    Next
    buffer.Append("</PRINCIPALS>")
    buffer.Append("<MAX_USER_COUNT>" & Utils.EncryptTripleDES(MaxUserCount.ToString, "BELRELIOUserCount" & Key) & "</MAX_USER_COUNT>")
    buffer.Append("</BELRELIO_LICENCE>")
    Return Utils.EncryptTripleDES(buffer.ToString, "BELRELIOEncryptionKey" & Key)
  End Function

  Public Sub Deserialize(ByVal EncryptedStr As String)
    Dim appName, _expire, _issued, sMaxUserCount As String
    Dim PrincipalsNode As XmlNodeList

    ' The whole document is decrypted with the current Key, which must equal the Key used by
    ' Serialize.
    Dim xml As String = Utils.DecryptTripleDES(EncryptedStr, "BELRELIOEncryptionKey" & Key)

    Dim myXMLdoc As New XmlDocument
    myXMLdoc.LoadXml(xml)

    appName = Utils.GetXMLNodeElementValue(myXMLdoc.DocumentElement, "APPLICATION_NAME")
    ' Rejects a licence written for another application before any other field is read.
    If ApplicationName <> appName Then
      Throw New Exception("The application name is not valid in this licence")
    End If

    _expire = Utils.GetXMLNodeElementValue(myXMLdoc.DocumentElement, "EXPIRES")
    Expires = Utils.DecryptDate_MD5(_expire, "BELRELIODate" & Key)

    _issued = Utils.GetXMLNodeElementValue(myXMLdoc.DocumentElement, "ISSUED")
    Issued = Utils.DecryptDate_MD5(_issued, "BELRELIODate" & Key)

    ApplicationVersion = Utils.GetXMLNodeElementValue(myXMLdoc.DocumentElement, "APPLICATION_VERSION")

    sMaxUserCount = Utils.GetXMLNodeElementValue(myXMLdoc.DocumentElement, "MAX_USER_COUNT")
    ' A missing or empty MAX_USER_COUNT means 0. Otherwise the decrypted text must parse as an
    ' Integer, or CInt throws.
    If String.IsNullOrEmpty(sMaxUserCount) Then
      MaxUserCount = 0
    Else
      MaxUserCount = CInt(Utils.DecryptTripleDES(sMaxUserCount, "BELRELIOUserCount" & Key))
    End If

    PrincipalsNode = myXMLdoc.DocumentElement.SelectNodes("PRINCIPALS/PRINCIPAL")
    ' Cleared first so repeated calls replace the list instead of appending to it.
    EncryptedPrincipalNames.Clear()
    For Each n As XmlNode In PrincipalsNode
      EncryptedPrincipalNames.Add(n.InnerText.Trim)
    Next
  End Sub

  ''' <summary>
  ''' Checks run in order: application name, principal, expiry, then version, but only when both
  ''' version strings are non-empty.
  ''' </summary>
  Public Sub Validate(ByVal _ApplicationName As String, ByVal _PrincipalName As String, _
                      ByVal _ApplicationVersion As String)
    If ApplicationName <> _ApplicationName Then
      Throw New Exception("The licence does not contain a valid application name")
    End If

    If Not MatchPrincipalName(_PrincipalName) Then
      Throw New Exception("The licence is not valid for this principal (" & _PrincipalName & ")")
    End If

    ' Compares against today's date, so a licence expiring today still passes.
    If Expires < Today Then
      Throw New Exception("The " & IIf(Me.IsTrial, "trial", "") & _
                          " licence has expired since " & Expires)
    End If
    If _ApplicationVersion <> "" AndAlso ApplicationVersion <> "" Then
      ValidateVersion(_ApplicationVersion)
    End If
  End Sub

  ''' <summary>
  ''' The licence version is an upper bound. For example, licence "2.1" accepts "2.0" and "2.1" but
  ''' throws for "2.2". Text that Version cannot parse throws before the comparison.
  ''' </summary>
  Public Sub ValidateVersion(ByVal _ApplicationVersion As String)
    If Me.IsTrial Then Return
    Dim appVer As New Version(_ApplicationVersion)
    Dim licVer As New Version(ApplicationVersion)
    If licVer.CompareTo(appVer) < 0 Then
      Throw New Exception("The licence is not valid for this application version (" & _ApplicationVersion & "). This licence is issued for version " & ApplicationVersion & " or lower.")
    End If
  End Sub

  ''' <summary>
  ''' Once Issued plus the assurance months is on or before today, versions above the licence's are
  ''' refused. For example, with a "1.0" licence and 12 months, "2.0" passes within the first 12
  ''' months and throws afterwards. Equal or lower versions pass.
  ''' </summary>
  Public Sub ValidateSoftwareAssurance(ByVal NewAppVersion As String)
    If Me.IsTrial Then Return
    If ApplicationVersion = "" OrElse NewAppVersion = "" Then Return
    Dim newAppVer As New Version(NewAppVersion)
    Dim licVer As New Version(ApplicationVersion)
    If Me.NumberOfMonthsForSoftwareAssurance > 0 Then
      If Me.Issued.AddMonths(Me.NumberOfMonthsForSoftwareAssurance) <= Today AndAlso _
      licVer.CompareTo(newAppVer) < 0 Then
        Throw New Exception("This licence does not support further upgrading, since " & Issued.AddMonths(Me.NumberOfMonthsForSoftwareAssurance).ToShortDateString)
      End If
    End If
  End Sub

  ''' <summary>
  ''' A new trial starts only when nothing is stored. Otherwise the loaded licence stays as is, so
  ''' calling this again does not push Expires forward.
  ''' </summary>
  Public Sub ActivateTrial()
    If Not LoadFromPersistedMedium() Then
      Me.Expires = Today.AddMonths(NumberOfMonthsForTrialExpiration)
      Persist()
    End If
  End Sub
  ''' <summary>
  ''' ActivateTrial treats a True result from LoadFromPersistedMedium as an existing stored licence
  ''' and False as none.
  ''' </summary>
  Public MustOverride Sub Persist()
  Public MustOverride Function LoadFromPersistedMedium() As Boolean

End Class
