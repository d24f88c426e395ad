' These are SharePoint server object-model helpers. They attach or detach a custom forms web part
' on a list's new, edit or display form page, and they also provide form-URL lookup, string-list
' conversion and web.config modification building. RegisterPowerFormsOnList takes one of two
' routes: it either calls a layouts registration page over HTTP, or it resolves the form page URL
' from the list's content type and passes it to ActivateWebPartToPage or DeActivateWebPartToPage.
' Activation imports the web part from the web part gallery through CreateWebPart, then updates or
' adds it while hiding the page's other web parts. Deactivation deletes it and sets the others'
' visibility. WebConfigHelper walks an XML fragment recursively into ordered
' SPWebConfigModification entries, using one shared counter for sequence numbers and for
' placeholder path predicates.
Imports System.Web, System.Web.UI
Imports System.Net
Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.XPath
Imports Microsoft.Win32
Imports System.Diagnostics
Imports Microsoft.SharePoint
Imports System.Web.UI.WebControls.WebParts
Imports System.Reflection
Imports Microsoft.SharePoint.Administration
Imports System.Collections.Generic
Imports System.Xml
Imports System.Text
Imports System.Threading
Imports System.Globalization
Module Utils
  ''' <summary>
  ''' ''' This method will register the POwerForms for this list . It can be edit/new/view
  ''' </summary>
  ''' <param name="_Web">opened web context</param>
  ''' <param name="listId">ID of the list </param>
  ''' <param name="FormType">edit or new or view form of the sharepoint</param>
  ''' <param name="ContentTypeName">content type affected</param>
  ''' <param name="Remove">in fact unregister the power forms if TRUE</param>
  ''' <remarks></remarks>
  Public Sub RegisterPowerFormsOnList(ByVal _Web As SPWeb, ByVal listId As String, ByVal FormType As SharepointFormType, ByVal ContentTypeName As String, ByVal Remove As Boolean, ByVal UseHTTPRequest As Boolean)
    ' UseHTTPRequest chooses between the registration page, reached with the process's default
    ' credentials, and editing the form page directly in this process.
    If UseHTTPRequest Then
      RegisterPowerFormsOnList_Http(_Web, listId, FormType, ContentTypeName, Remove)
    Else
      RegisterPowerFormsOnList_OM(_Web, listId, FormType, ContentTypeName, Remove)
    End If
  End Sub
  ''' <summary>
  ''' ''' This method will register the POwerForms for this list . It can be edit/new/view
  ''' </summary>
  ''' <param name="_Web">opened web context</param>
  ''' <param name="listId">ID of the list </param>
  ''' <param name="FormType">edit or new or view form of the sharepoint</param>
  ''' <param name="ContentTypeName">content type affected</param>
  ''' <param name="Remove">in fact unregister the power forms if TRUE</param>
  ''' <remarks></remarks>
  Public Sub RegisterPowerFormsOnList_Http(ByVal _Web As SPWeb, ByVal listId As String, ByVal FormType As SharepointFormType, ByVal ContentTypeName As String, ByVal Remove As Boolean)
    ' A FormType outside the three enum values leaves actionName empty, and the request is still
    ' sent.
    Dim actionName = ""
    Select Case FormType
      Case SharepointFormType.DispForm
        actionName = "RegisterDisplay"
      Case SharepointFormType.EditForm
        actionName = "RegisterEdit"
      Case SharepointFormType.NewForm
        actionName = "RegisterNew"
    End Select
    ' Only listId, the action and the web's site URL vary in this query; ContentTypeName is always
    ' sent as the fixed value item.
    Dim registerRequest = CType(System.Net.HttpWebRequest.Create(_Web.Url & "/_layouts/BELRELIO/PowerWebForms/RegisterPowerWebFormsPage.aspx?action=" & actionName & "&IsHTML=True&listId=" & listId & "&Source=" & _Web.Site.Url & "&ContentTypeName=item"), System.Net.HttpWebRequest)
    registerRequest.Credentials = CredentialCache.DefaultCredentials
    registerRequest.UnsafeAuthenticatedConnectionSharing = True
    ' The timeout is in milliseconds, so 300000 allows five minutes for the whole request.
    registerRequest.Timeout = 300000
    ' GetResponse throws a WebException for an error status, so a failed registration reaches the
    ' caller as an exception.
    Dim reader = New StreamReader(registerRequest.GetResponse().GetResponseStream())
    Dim output = reader.ReadToEnd()
  End Sub
  Public Sub RegisterPowerFormsOnList_OM(ByVal _Web As SPWeb, ByVal listId As String, ByVal FormType As SharepointFormType, ByVal ContentTypeName As String, ByVal Remove As Boolean)

    ' The trailing slash lets server & tmpURL join cleanly once the leading slash is stripped from
    ' tmpURL below; for example, a web URL ending in /a becomes /a/.
    Dim server = _Web.Url
    If server.EndsWith("/") = False Then
      server = server & "/"
    End If
    Dim _Site = _Web.Site


    With _Web
      ' This lets the web part manager save changes during a request that carries no validated
      ' form digest.
      .AllowUnsafeUpdates = True
      ' listId must be a GUID string; otherwise New Guid throws a FormatException before anything
      ' changes.
      Dim _List As SPList = .Lists(New Guid(listId))
      Dim tmpContentType As SPContentType = Nothing
      For Each ct As SPContentType In _List.ContentTypes
        ' The name is lowercased with en-US rules before comparing, so a content type name only
        ' matches when passed in lowercase; a content type id string also matches. The loop never
        ' stops early, so the last match wins.
        If ct.Name.ToLower(New CultureInfo("en-US")) = ContentTypeName Or ct.Id.ToString = ContentTypeName Then
          tmpContentType = ct
        End If
      Next
      ' An empty form URL means the content type does not override the page, and the defaults
      ' below fill it in.
      Dim EditFormURL As String = tmpContentType.EditFormUrl
      Dim NewFormURL As String = tmpContentType.NewFormUrl
      Dim DisplayFormURL As String = tmpContentType.DisplayFormUrl
      Dim tmpURL = ""
      If IsDocumentLibrary(_List) Then
        ' NewForm is rejected for libraries before any page is touched, so the NewFormURL branch
        ' of the Select below is never reached here.
        If FormType = SharepointFormType.NewForm Then
          Throw New Exception("NewForm.aspx is not a valid page for document libraries")
        End If
        ' Library defaults live in the root folder's Forms subfolder; for example, root folder
        ' Docs gives Docs/Forms/EditForm.aspx.
        If EditFormURL = "" Then EditFormURL = _List.RootFolder.Name & "/Forms/EditForm.aspx"
        If DisplayFormURL = "" Then DisplayFormURL = _List.RootFolder.Name & "/Forms/DispForm.aspx"
        Select Case FormType
          Case SharepointFormType.DispForm
            tmpURL = DisplayFormURL
          Case SharepointFormType.EditForm
            tmpURL = EditFormURL
          Case SharepointFormType.NewForm
            tmpURL = NewFormURL
        End Select
        ' The leading slash goes because server already ends with one; for example,
        ' /Lists/T/DispForm.aspx becomes Lists/T/DispForm.aspx.
        If tmpURL.StartsWith("/") Then
          tmpURL = tmpURL.Remove(0, 1)
        End If
        If Remove Then
          ' Removal deletes the forms web part and passes False, so the page's other web parts are
          ' shown again.
          DeActivateWebPartToPage(_Web, server & tmpURL, "HTMLPowerFormsWebPart.webpart", "Main", 0, _List.Title, False)
        Else
          ' Activation hides the other web parts and puts the forms web part in zone Main at index
          ' 0. It makes that web part view-only only when the page is the display form.
          ActivateWebPartToPage(_Web, server & tmpURL, "HTMLPowerFormsWebPart.webpart", "Main", 0, _List.Title, True, FormType = SharepointFormType.DispForm)
        End If
      Else
        ' List defaults sit under Lists plus the root folder name; for example, root folder Tasks
        ' gives Lists/Tasks/NewForm.aspx.
        If EditFormURL = "" Then EditFormURL = "Lists/" & _List.RootFolder.Name & "/EditForm.aspx"
        If NewFormURL = "" Then NewFormURL = "Lists/" & _List.RootFolder.Name & "/NewForm.aspx"
        If DisplayFormURL = "" Then DisplayFormURL = "Lists/" & _List.RootFolder.Name & "/DispForm.aspx"
        Select Case FormType
          Case SharepointFormType.DispForm
            tmpURL = DisplayFormURL
          Case SharepointFormType.EditForm
            tmpURL = EditFormURL
          Case SharepointFormType.NewForm
            tmpURL = NewFormURL
        End Select
        If tmpURL.StartsWith("/") Then
          tmpURL = tmpURL.Remove(0, 1)
        End If
        If Remove Then
          DeActivateWebPartToPage(_Web, server & tmpURL, "HTMLPowerFormsWebPart.webpart", "Main", 0, _List.Title, False)
        Else
          ActivateWebPartToPage(_Web, server & tmpURL, "HTMLPowerFormsWebPart.webpart", "Main", 0, _List.Title, True, FormType = SharepointFormType.DispForm)
        End If

      End If
    End With
  End Sub

#Region "WEBPARTCREATION"
  Public Enum SharepointFormType As Integer
    NewForm = 0
    EditForm = 1
    DispForm = 2
  End Enum
  ''' <summary>
  ''' Add the web part to the form page and hide the other web parts of the page.
  ''' </summary>
  ''' <param name="web">opened web context</param>
  ''' <param name="pageUrl">url of the form page</param>
  ''' <param name="webPartNameToAdd">file name of the web part in the gallery</param>
  ''' <param name="zoneID">zone where the web part is added</param>
  ''' <param name="zoneIndex">index of the web part in the zone</param>
  ''' <returns>Return  the id of the new webpart added. "0" if it could not be created </returns>
  ''' <remarks></remarks>
  Public Function ActivateWebPartToPage(ByVal web As SPWeb, ByVal pageUrl As String, _
ByVal webPartNameToAdd As String, _
ByVal zoneID As String, ByVal zoneIndex As Integer, ByVal webPartTitleToHide As String, _
ByVal IsHidden As Boolean, ByVal MakeViewOnly As Boolean) As String
    ' This flag records whether the page already holds a forms web part, so a repeated activation
    ' updates it instead of adding a second copy.
    Dim HasPowerForms As Boolean = False

    ' stTrace collects each step reached and is appended to the outer exception, showing how far
    ' registration got.
    Dim stTrace As String = "Page URL: " & pageUrl & ", webPartNameToAdd:" & webPartNameToAdd & ", webPartTitleToHide:" & webPartTitleToHide & ", zoneID:" & zoneID
    Try
      stTrace &= vbCrLf & "opening web part manager at " & pageUrl & "..."
      Using manager As Microsoft.SharePoint.WebPartPages.SPLimitedWebPartManager = web.GetLimitedWebPartManager(pageUrl, System.Web.UI.WebControls.WebParts.PersonalizationScope.Shared)
        stTrace &= vbCrLf & "...opened webPArtManager successfully"
        ' The gallery import happens before the page is inspected, so a missing gallery file
        ' raises an error even when the page already has the web part.
        Using newWebPart As System.Web.UI.WebControls.WebParts.WebPart = CreateWebPart(web, webPartNameToAdd, manager)
          stTrace &= vbCrLf & " created web part successfully"
          If newWebPart IsNot Nothing Then
            Try
              ' Each existing web part is saved on its own. The forms web part gets the list name
              ' and display mode, and every other web part gets Hidden set to IsHidden.
              For Each wp As WebPart In manager.WebParts
                If wp.GetType.ToString.Contains("HTMLPowerFormsWebPart") Then
                  ' CObj defers member lookup to run time, so ListName and DisplayMode must exist
                  ' on the actual web part type or a MissingMemberException is raised.
                  CObj(wp).ListName = webPartTitleToHide
                  CObj(wp).DisplayMode = MakeViewOnly
                  HasPowerForms = True
                Else
                  wp.Hidden = IsHidden
                End If
                manager.SaveChanges(wp)
              Next

              ' The imported instance is added only when no forms web part was found. Its
              ' properties are set after AddWebPart and then saved.
              If (HasPowerForms = False) Then
                manager.AddWebPart(newWebPart, zoneID, zoneIndex)
                CObj(newWebPart).ListName = webPartTitleToHide
                CObj(newWebPart).DisplayMode = MakeViewOnly
                manager.SaveChanges(newWebPart)
              End If
              ' The imported instance's ID is returned in both branches, including when an
              ' existing web part was updated instead.
              Return newWebPart.ID
            Catch ex As Exception
              ' This message is wrapped again by the outer catch, giving "Error while
              ' registration.Could not activate web part:..." followed by the trace.
              Throw New Exception("Could not activate web part:" & ex.Message)
            End Try
          End If
          ' "0" is returned when CreateWebPart yields Nothing.
          Return "0"
        End Using

      End Using
    Catch ex As Exception
      Throw New Exception("Error while registration." & ex.Message & vbCrLf & vbCrLf & _
"Debug Info: " & stTrace)
    End Try
  End Function
  ''' <summary>
  '''  create web part instance on the new page from the webpart name.
  ''' </summary>
  ''' <param name="web">pbened web context</param>
  ''' <param name="webPartType">webpart name to load</param>
  ''' <param name="manager">the web part manager</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function CreateWebPart(ByVal web As SPWeb, ByVal webPartType As String, ByVal manager As Microsoft.SharePoint.WebPartPages.SPLimitedWebPartManager) As WebPart
    ' The CAML query matches the gallery file name through FileLeafRef, for example
    ' HTMLPowerFormsWebPart.webpart.
    Dim query As New SPQuery()
    Dim newWebPart As WebPart = Nothing
    ' Query to find the webPart of a given Type
    query.Query = String.Format(CultureInfo.CurrentCulture, "<Where><Eq><FieldRef Name='FileLeafRef'/><Value Type='File'>{0}</Value></Eq></Where>", webPartType)
    Dim webPartGallery As SPList = Nothing
    ' The web part gallery is read from the site collection's root web, so a subweb reaches it
    ' through Site.RootWeb.
    If web.ParentWeb Is Nothing Then
      webPartGallery = web.GetCatalog(SPListTemplateType.WebPartCatalog)
    Else
      webPartGallery = web.Site.RootWeb.GetCatalog(SPListTemplateType.WebPartCatalog)
    End If
    Dim webParts As SPListItemCollection = webPartGallery.GetItems(query)
    ' With no matching file an exception is thrown; with several matches the first item is used.
    If webParts.Count = 0 Then
      Throw New Exception("No webPart Type " & webPartType & " exist.")
    End If

    ' The .webpart file is read as text through the root web, and the null XmlResolver stops the
    ' reader from resolving external resources while parsing.
    Dim reader As New XmlTextReader(New StringReader(web.Site.RootWeb.GetFileAsString(webParts(0).File.Url)))
    reader.XmlResolver = Nothing
    Dim errorMesage As String = ""
    ' The imported web part belongs to this manager's page but is not placed in a zone until
    ' AddWebPart is called.
    newWebPart = manager.ImportWebPart(reader, errorMesage)
    Return newWebPart
  End Function
  ''' <summary>
  ''' Every web part whose DisplayTitle equals the given title exactly, case included, gets Hidden
  ''' set to IsHidden and is saved; the function always returns an empty string.
  ''' </summary>
  Public Function ChangeWebPartVisibility(ByVal web As SPWeb, ByVal pageUrl As String, ByVal webPartTitleToHide As String, ByVal IsHidden As Boolean) As String
    Using manager As Microsoft.SharePoint.WebPartPages.SPLimitedWebPartManager = web.GetLimitedWebPartManager(pageUrl, System.Web.UI.WebControls.WebParts.PersonalizationScope.Shared)
      For Each wp As WebPart In manager.WebParts
        If wp.DisplayTitle = webPartTitleToHide Then
          wp.Hidden = IsHidden
          manager.SaveChanges(wp)
        End If
      Next
    End Using
    Return ""
  End Function
  Public Function DeActivateWebPartToPage(ByVal web As SPWeb, ByVal pageUrl As String, _
ByVal webPartNameToAdd As String, _
ByVal zoneID As String, ByVal zoneIndex As Integer, ByVal webPartTitleToHide As String, _
ByVal IsHidden As Boolean) As String
    Using manager As Microsoft.SharePoint.WebPartPages.SPLimitedWebPartManager = web.GetLimitedWebPartManager(pageUrl, System.Web.UI.WebControls.WebParts.PersonalizationScope.Shared)
      Try
        ' The web parts are copied to a separate list first because deleting from manager.WebParts
        ' while enumerating it would break the enumeration.
        Dim wpList As New List(Of WebPart)
        For Each wp As WebPart In manager.WebParts
          wpList.Add(wp)
        Next
        For Each wp As WebPart In wpList
          ' Every web part whose type name contains the marker is deleted; each of the others gets
          ' Hidden set to IsHidden and is saved.
          If wp.GetType.ToString.Contains("HTMLPowerFormsWebPart") Then
            manager.DeleteWebPart(wp)
          Else
            wp.Hidden = IsHidden
            manager.SaveChanges(wp)
          End If
        Next

        ' "1" signals success; any failure is rethrown with its message.
        Return "1"
      Catch ex As Exception
        Throw New Exception("Could not deactivate web part: " & ex.Message)
      End Try

    End Using
  End Function

  Public Function IsDocumentLibrary(ByVal lst As SPList) As Boolean
    ' The exact runtime type is compared, so only these two classes count and any other subclass
    ' of SPDocumentLibrary is treated as a plain list.
    Return (lst.GetType() Is GetType(SPDocumentLibrary)) OrElse (lst.GetType() Is GetType(SPPictureLibrary))
  End Function
#End Region

#Region "frontend code"
  ''' <summary>
  ''' Absolute defaults are built from the parent web URL. For example, list root folder Tasks gives
  ''' the web URL followed by /Lists/Tasks/EditForm.aspx, and a library asked for NewForm returns an
  ''' empty string.
  ''' </summary>
  Public Function GetFormURL(ByVal lst As SPList, ByVal ContentTypeName As String, ByVal _FormType As SharepointFormType) As String
    Dim theList As SPList
    theList = lst
    Dim NewFormURL As String = ""
    Dim EditFormURL As String = ""
    Dim DispFormURL As String = ""
    If IsDocumentLibrary(theList) = False Then
      NewFormURL = theList.ParentWeb.Url & "/Lists/" & theList.RootFolder.Name & "/NewForm.aspx"
      EditFormURL = theList.ParentWeb.Url & "/Lists/" & theList.RootFolder.Name & "/EditForm.aspx"
      DispFormURL = theList.ParentWeb.Url & "/Lists/" & theList.RootFolder.Name & "/DispForm.aspx"
    Else
      If _FormType = SharepointFormType.NewForm Then
        Return "" 'NEW not available for library
      Else
        NewFormURL = theList.ParentWeb.Url & "/" & theList.RootFolder.Name & "/Forms/NewForm.aspx"
        EditFormURL = theList.ParentWeb.Url & "/" & theList.RootFolder.Name & "/Forms/EditForm.aspx"
        DispFormURL = theList.ParentWeb.Url & "/" & theList.RootFolder.Name & "/Forms/DispForm.aspx"
      End If
    End If
    ' Non-empty content type form URLs replace the defaults, and they are returned as stored on
    ' the content type.
    If theList.ContentTypes.Count > 0 Then
      Dim CT As SPContentType
      CT = theList.ContentTypes(ContentTypeName)
      If String.IsNullOrEmpty(CT.NewFormUrl) = False Then
        NewFormURL = CT.NewFormUrl
      End If
      If String.IsNullOrEmpty(CT.EditFormUrl) = False Then
        EditFormURL = CT.EditFormUrl
      End If
      If String.IsNullOrEmpty(CT.DisplayFormUrl) = False Then
        DispFormURL = CT.DisplayFormUrl
      End If
    End If
    Dim FormName As String = ""
    ' A value outside the enum returns the empty FormName.
    Select Case _FormType
      Case SharepointFormType.NewForm
        Return NewFormURL
      Case SharepointFormType.EditForm
        Return EditFormURL
      Case SharepointFormType.DispForm
        Return DispFormURL
      Case Else
        Return FormName
    End Select

  End Function
  ''' <summary>
  ''' Check if the current list context has already PowerForms inserted. If yes return TRUE.
  ''' </summary>
  ''' <param name="tmpList">List to check</param>
  ''' <param name="FormURL">Form URL reference to check</param>
  ''' <returns>Boolean</returns>
  ''' <remarks></remarks>
  Public Function IsHTMLComponentEnabledInURL(ByVal tmpList As SPList, ByRef FormURL As String) As Boolean
    Dim RESULT As Boolean = False
    Using manager As Microsoft.SharePoint.WebPartPages.SPLimitedWebPartManager = tmpList.ParentWeb.GetLimitedWebPartManager(FormURL, System.Web.UI.WebControls.WebParts.PersonalizationScope.Shared)
      For Each wp As WebPart In manager.WebParts
        If wp.GetType.ToString.Contains("HTMLPowerFormsWebPart") Then
          RESULT = True
        End If
      Next

    End Using
    Return RESULT
  End Function
  ''' <summary>
  ''' convert a list of content type to a string for description purpose
  ''' </summary>
  ''' <param name="list">list of content type to list</param>
  ''' <returns>value of the list</returns>
  ''' <remarks></remarks>
  Public Function ConcatContentTypeNames(ByVal list As List(Of SPContentType)) As String
    Dim RES As String = ""
    ' Names are joined with ", ", so an empty list gives an empty string and one item gives just
    ' its name.
    For I = 0 To list.Count - 1
      If I > 0 Then
        RES &= ", "
      End If
      RES &= list(I).Name
    Next
    Return RES
  End Function
#End Region

#Region " CONVERSION UTILITIES "
  ''' <summary>
  ''' Each non-null item is written with the separator before it, and the leading separator is cut
  ''' off at the end. For example, {"a","b'c"} with quotes and escaping gives 'a','b''c'.
  ''' ObjectPropertyToUse reads that property by reflection instead of the item itself, and a null
  ''' property value counts as empty.
  ''' </summary>
  Public Function ArrayListToCS(ByVal _list As IList, Optional ByVal seperator As String = ",", _
Optional ByVal EncloseInSingleQuotes As Boolean = False, Optional ByVal EscapeForDB As Boolean = False, Optional ByVal ObjectPropertyToUse As String = "") As String
    If _list Is Nothing Then Return ""

    Dim RES As String = ""
    For Each Str As Object In _list
      If Not Str Is Nothing Then
        Dim ValueToAdd As String
        If ObjectPropertyToUse = "" Then
          ValueToAdd = Str
        Else
          Dim TmpObj = Str.GetType.GetProperty(ObjectPropertyToUse).GetValue(Str, Nothing)
          If TmpObj IsNot Nothing Then
            ValueToAdd = TmpObj.ToString
          Else
            ValueToAdd = ""
          End If
        End If

        RES &= seperator
        If EncloseInSingleQuotes Then RES &= "'"
        If EscapeForDB Then
          RES &= ValueToAdd.Replace("'", "''")
        Else
          RES &= ValueToAdd
        End If
        If EncloseInSingleQuotes Then RES &= "'"
      End If
    Next
    ' The leading separator is cut only when the result is not blank after trimming; with a
    ' whitespace separator and only empty values it stays.
    If RES.Trim > "" Then
      RES = RES.Remove(0, seperator.Length)
    End If
    Return RES
  End Function
  ''' <summary>
  ''' The text is split on the whole separator string, and each piece is trimmed. Empty pieces are
  ''' kept, so "a, ,b" gives a, an empty string and b, and blank input gives an empty list.
  ''' </summary>
  Public Function CSToArrayList(ByVal cs_string As String, Optional ByVal seperator As String = ",") As ArrayList
    Dim RES As New ArrayList
    If cs_string.Trim <> "" Then

      Dim tmpArray As String() = cs_string.Split(New String() {seperator}, StringSplitOptions.None)
      For Each item In tmpArray
        RES.Add(item.Trim)
      Next
    End If
    Return RES
  End Function
#End Region


#Region " WEBCONFIG TOOLS "
  Public Class WebConfigHelper
    ''' <summary>
    ''' _seq is shared by all calls and is only ever incremented, so sequence numbers and
    ''' placeholder predicates keep rising across runs in the same process. ConfigOwner tags every
    ''' modification so they can be handled together by owner.
    ''' </summary>
    Public Shared _seq As Integer = 0
    Public Shared ConfigOwner As String = "BELRELIOPowerForms"

    ''' <summary>
    ''' handle recursivly all nodes describe in the web.config file
    ''' </summary>
    ''' <param name="collection">list on where all nodes must be added to proceed to web.config patching</param>
    ''' <param name="node">xml nodes to handle</param>
    ''' <param name="mod">a web.confgi change which will be modified</param>
    ''' <remarks></remarks>
    Public Shared Sub AddChildren(ByVal collection As List(Of SPWebConfigModification), ByVal node As XmlNode, ByVal [mod] As SPWebConfigModification)

      ' The attribute predicate is built before _seq is incremented below, so a placeholder uses
      ' the counter's current value.
      Dim attributes As String = GetAttributeString(node)

      ' The incoming modification's type belongs to the parent element; it is captured before
      ' [mod] is replaced and decides how this element is emitted.
      Dim modType As SPWebConfigModification.SPWebConfigModificationType = [mod].Type

      [mod] = New SPWebConfigModification(node.Name, GetOuterPath(node.ParentNode))

      ' An element with no attributes but with children, under an EnsureSection parent, becomes a
      ' section itself, which lets nested sections chain. The first call must pass a modification
      ' of type EnsureSection for this to apply at the top level.
      If node.Attributes.Count = 0 AndAlso modType = SPWebConfigModification.SPWebConfigModificationType.EnsureSection AndAlso node.HasChildNodes Then
        [mod].Value = [mod].Name
        [mod].Type = SPWebConfigModification.SPWebConfigModificationType.EnsureSection
      Else

        ' The attribute predicate makes the name unique among siblings; for example, add with key
        ' a becomes add with a case-insensitive key test on a.
        [mod].Name &= attributes

        'belrelio_IgnoreAttributesOnName
        If node.Attributes.Count > 0 Then
          'belrelio_IgnoreAttributesOnName
          Dim attr = node.Attributes("belrelio_IgnoreAttributesOnName")
          ' When the marker attribute is TRUE, the name stays the bare element name. The marker is
          ' also removed from the node so the value written into web.config does not carry it.
          If attr IsNot Nothing Then
            If attr.Value.ToUpper = "TRUE" Then
              [mod].Name = node.Name
              node.Attributes.RemoveNamedItem("belrelio_IgnoreAttributesOnName")
            End If
          End If
        End If

        ' The value keeps only the element's own tag and attributes, because each child element gets
        ' its own modification in the recursion below. For example, <add key='a'><x/></add> becomes
        ' <add key='a'></add>. An element without child elements keeps its text.
        [mod].Value = If(node.SelectSingleNode("*") Is Nothing, node.OuterXml, node.OuterXml.Replace(node.InnerXml, ""))
        [mod].Type = SPWebConfigModification.SPWebConfigModificationType.EnsureChildNode
      End If

      [mod].Owner = ConfigOwner
      ' Interlocked.Increment returns the new value, giving each modification a higher Sequence
      ' than the one before it.
      [mod].Sequence = CUInt(Interlocked.Increment(_seq))
      collection.Add([mod])

      ' Only element children recurse, and each one receives this modification so its type guides
      ' how the child is emitted.
      If (node.HasChildNodes) Then
        For Each child As XmlNode In node.ChildNodes
          If child.NodeType = XmlNodeType.Element Then
            AddChildren(collection, child, [mod])
          End If
        Next
      End If
    End Sub

    ''' <summary>
    ''' The path is built from the document element downward, with the document element's segment
    ''' having no leading slash. Every segment carries its predicates, and a node without a parent
    ''' yields "/".
    ''' </summary>
    Private Shared Function GetOuterPath(ByVal node As XmlNode) As String

      If node.ParentNode Is Nothing Then
        Return "/"

      ElseIf node.ParentNode.NodeType = XmlNodeType.Document Then
        Return Convert.ToString(node.Name) & GetAttributeString(node)

      Else

        Return GetOuterPath(node.ParentNode) & "/" & Convert.ToString(node.Name) & GetAttributeString(node)

      End If
    End Function
    Private Shared Function GetAttributeString(ByVal node As XmlNode) As String

      Dim attributes As New StringBuilder()

      ' An attribute-less element other than the document element gets a placeholder predicate
      ' from _seq padded to three digits; for example, 7 gives ['007'='007']. It compares two
      ' equal literals, so it always holds while keeping names distinct.
      If (node.Attributes.Count = 0) AndAlso Not node.Name = node.OwnerDocument.DocumentElement.Name Then
        attributes.Append(String.Format("['{0}'='{1}']", _seq.ToString().PadLeft(3, "0"c), _seq.ToString().PadLeft(3, "0"c)))
      Else

        For Each Attr As XmlAttribute In node.Attributes
          If Attr.Name <> "belrelio_IgnoreAttributesOnName" Then
            ' translate upper-cases the ASCII letters on both sides, so attribute values match
            ' without regard to case for a to z.
            attributes.Append(String.Format("[translate(@{0},'abcdefghijklmnopqrstuvwxyz','ABCDEFGHIJKLMNOPQRSTUVWXYZ')=translate('{1}','abcdefghijklmnopqrstuvwxyz','ABCDEFGHIJKLMNOPQRSTUVWXYZ')]", Attr.Name, Attr.Value))
          End If
        Next

      End If

      Return attributes.ToString()

    End Function

  End Class
#End Region

End Module
