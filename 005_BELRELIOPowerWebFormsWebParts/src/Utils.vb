' Shared helpers for the PowerForms ribbon actions. They resolve a list's New, Edit and Display
' form URLs, detect whether a form page already hosts HTMLPowerFormsWebPart, and format or split
' delimited strings. They also generate the client-side switch function that routes ribbon menu
' clicks to URLs and register ribbon buttons with the current page. RibbonMenuButton carries each
' button's data: Serialize turns it into a ribbon Button XML element for SPRibbon, and its
' ExtraProperties supply the "NavigateURL" read by the generated script. Licence validation wraps
' any failure in a plain Exception that carries only the original message.
Imports Microsoft.SharePoint
Imports System.Web.UI
Imports Microsoft.SharePoint.WebControls
Imports System.Collections.Generic
Imports System.Web
Imports Microsoft.SharePoint.WebPartPages
Imports System.Web.UI.WebControls.WebParts
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Security.Permissions
Imports System.ComponentModel
Imports System.Xml
Imports BELRELIO.Licencing
Imports Microsoft.SharePoint.WebPartPages.Communication
Imports Microsoft.SharePoint.Navigation
Imports System.Linq

Public Class Utils

    Public Enum SharepointFormType
        NewForm = 0
        EditForm = 1
        DispForm = 2
    End Enum


    ''' <summary>
    ''' Compares exact runtime types, so a subclass of either library type counts as a plain list.
    ''' </summary>
    Public Shared Function IsDocumentLibrary(ByVal lst As SPList) As Boolean

        'check if the list is a standard document library or a picture library
        Return (lst.GetType Is GetType(SPDocumentLibrary)) OrElse (lst.GetType Is GetType(SPPictureLibrary))


    End Function

    ''' <summary>
    ''' Starts from the default form location for the list kind and lets the named content type's
    ''' own form URL override it. For example, a list with root folder "Tasks" defaults to &lt;web
    ''' url&gt;/Lists/Tasks/DispForm.aspx, and a library "Docs" defaults to &lt;web
    ''' url&gt;/Docs/Forms/DispForm.aspx.
    ''' </summary>
    Public Shared Function GetFormURL(ByVal lst As SPList, ByVal ContentTypeName As String, ByVal _FormType As SharepointFormType) As String

        Dim tmpList As SPList = lst
        Dim NewFormURL, EditFormURL, DispFormURL As String
        NewFormURL = "" : EditFormURL = "" : DispFormURL = ""

        If Utils.IsDocumentLibrary(tmpList) = False Then
            NewFormURL = tmpList.ParentWeb.Url & "/Lists/" & tmpList.RootFolder.Name & "/NewForm.aspx"
            EditFormURL = tmpList.ParentWeb.Url & "/Lists/" & tmpList.RootFolder.Name & "/EditForm.aspx"
            DispFormURL = tmpList.ParentWeb.Url & "/Lists/" & tmpList.RootFolder.Name & "/DispForm.aspx"
        Else
            'document libraries have subfolder "Forms" where we keep default forms
            If _FormType = SharepointFormType.NewForm Then Return ""

            'otherwise
            NewFormURL = tmpList.ParentWeb.Url & "/" & tmpList.RootFolder.Name & "/Forms/NewForm.aspx"
            EditFormURL = tmpList.ParentWeb.Url & "/" & tmpList.RootFolder.Name & "/Forms/EditForm.aspx"
            DispFormURL = tmpList.ParentWeb.Url & "/" & tmpList.RootFolder.Name & "/Forms/DispForm.aspx"
        End If

        Dim ct As SPContentType

        ' Overrides are applied only when the list has content types; an empty custom URL keeps
        ' the default.
        If tmpList.ContentTypes.Count > 0 Then
            ct = tmpList.ContentTypes(ContentTypeName)
            If Not String.IsNullOrEmpty(ct.NewFormUrl) Then NewFormURL = ct.NewFormUrl
            If Not String.IsNullOrEmpty(ct.EditFormUrl) Then EditFormURL = ct.EditFormUrl
            If Not String.IsNullOrEmpty(ct.DisplayFormUrl) Then DispFormURL = ct.DisplayFormUrl
        End If

        Dim DefaultUrlToReturn As String = ""

        Select Case _FormType
            Case SharepointFormType.NewForm
                Return NewFormURL
            Case SharepointFormType.EditForm
                Return EditFormURL
            Case SharepointFormType.DispForm
                Return DispFormURL
            Case Else
                Return DefaultUrlToReturn
        End Select

    End Function

    ''' <summary>
    ''' Opens the shared-scope web part manager on the form page and reports True if any web part is
    ''' exactly HTMLPowerFormsWebPart. The Using block releases the manager afterwards.
    ''' </summary>
    Public Shared Function IsHTMLComponentEnabledInURL(ByVal tmpList As SPList, ByRef FormURL As String) As Boolean

        Dim returnValue As Boolean = False

        Using wpm As SPLimitedWebPartManager = tmpList.ParentWeb.GetLimitedWebPartManager(FormURL, PersonalizationScope.Shared)
            For Each wp As System.Web.UI.WebControls.WebParts.WebPart In wpm.WebParts
                'this means that Sharepoint Default Form for this is already replaced by this component
                If wp.GetType Is GetType(HTMLPowerFormsWebPart) Then returnValue = True
            Next
        End Using

        Return returnValue

    End Function

    ''' <summary>
    ''' Joins names with ", " in list order; ["Item", "Task"] gives "Item, Task", and an empty list
    ''' gives "".
    ''' </summary>
    Public Shared Function ConcatContentTypeNames(ByVal list As List(Of SPContentType)) As String

        Dim toreturn As String = ""

        For i As Integer = 0 To list.Count - 1

            If i > 0 Then toreturn = toreturn & ", "

            toreturn = toreturn & list.Item(i).Name

        Next

        Return toreturn

    End Function

    ''' <summary>
    ''' Each non-Nothing item is written as the separator plus an optionally quoted, optionally
    ''' doubled-quote value, and the leading separator is cut at the end. For example, ["a", "b"]
    ''' with quotes gives ",'a','b'" and then "'a','b'". Without ObjectPropertyToUse, items must be
    ''' convertible to String; with it, the named property is read by reflection and Nothing becomes
    ''' "".
    ''' </summary>
    Public Shared Function ArrayListToCS(ByVal _list As System.Collections.IList, Optional ByVal seperator As String = ",", Optional ByVal EncloseInSingleQuotes As Boolean = False, Optional ByVal EscapeForDB As Boolean = False, Optional ByVal ObjectPropertyToUse As String = "") As String

        If _list Is Nothing Then Return ""
        Dim cs_string As String = ""
        Dim currString As String
        For Each item In _list

            If item IsNot Nothing Then

                If ObjectPropertyToUse = "" Then
                    'if its simple string

                    currString = CType(item, String)

                Else

                    Dim ObjectType As Type = item.GetType
                    'if we define a specific property
                    Dim objectValue As Object = ObjectType.GetProperty(ObjectPropertyToUse).GetValue(item, Nothing)

                    If objectValue IsNot Nothing Then
                        currString = objectValue.ToString
                    Else
                        currString = ""
                    End If

                End If

                cs_string = cs_string & seperator
                If EncloseInSingleQuotes = True Then cs_string = cs_string & "'"
                If EscapeForDB = True Then
                    cs_string = cs_string & currString.Replace("'", "''")
                Else
                    cs_string = cs_string & currString
                End If
                If EncloseInSingleQuotes = True Then cs_string = cs_string & "'"


            End If

        Next
        ' The first separator is dropped only when the result is non-blank; an empty list returns
        ' "".
        If cs_string.Trim > "" Then cs_string = cs_string.Remove(0, seperator.Length)
        Return cs_string

    End Function

    ''' <summary>
    ''' Splits on the whole separator string and trims each piece, keeping empty pieces: "a, ,b"
    ''' gives ["a", "", "b"]. A blank input gives an empty list, and the input must not be Nothing
    ''' because Trim is called on it.
    ''' </summary>
    Public Shared Function CSToArrayList(ByVal cs_string As String, Optional ByVal seperator As String = ",") As ArrayList
        Dim returnArray As New ArrayList
        If cs_string.Trim <> "" Then
            Dim starr() As String = cs_string.Split(New String() {seperator}, StringSplitOptions.None)
            For Each item As String In starr
                returnArray.Add(item.Trim)
            Next
        End If
        Return returnArray
    End Function

    ''' <summary>
    ''' Emits one JavaScript function that switches on the clicked menu item ID. Each case asks for
    ''' confirmation using the button's tooltip description, with single quotes swapped for double
    ''' quotes, then navigates to its "NavigateURL" extra property. Unknown IDs show an alert.
    ''' </summary>
    Public Shared Function GenerateJSForDynamicButtons(ByVal _page As Page, ByVal AllButtons As List(Of RibbonMenuButton), ByVal functionName As String) As String

        Dim AllJS As String

        AllJS = "function " & functionName & "(belrelioMenuId)"
        AllJS = AllJS & System.Environment.NewLine
        AllJS = AllJS & "{"
        AllJS = AllJS & System.Environment.NewLine
        AllJS = AllJS & " switch(belrelioMenuId)"
        AllJS = AllJS & "{"

        For Each btn As RibbonMenuButton In AllButtons
            AllJS = AllJS & System.Environment.NewLine
            ' Every button needs a "NavigateURL" entry in ExtraProperties, or the dictionary
            ' lookup throws.
            AllJS = AllJS & "case '" & btn.MenuItemId & "': if (window.confirm('Are you sure you want to " & (btn.ToolTipDescription & "").Replace("'", """") & "?')) {document.location.href='" & btn.ExtraProperties("NavigateURL") & "';}"
            AllJS = AllJS & System.Environment.NewLine
            AllJS = AllJS & "break;"
        Next

        AllJS = AllJS & System.Environment.NewLine
        AllJS = AllJS & "default: alert('PowerWebForms: Could not find the equivalent action for menu item with id ' + belrelioMenuId);"
        AllJS = AllJS & "}"
        AllJS = AllJS & System.Environment.NewLine
        AllJS = AllJS & "}"

        ' The script is registered under a key built from the function name, so registering the
        ' same name again on one page leaves the first block in place. The script is also returned
        ' to the caller.
        _page.ClientScript.RegisterClientScriptBlock(_page.GetType, "belrelio_" & functionName.Trim, AllJS, True)

        Return AllJS

    End Function


    ''' <summary>
    ''' Appends the button's XML under the "._children" of the given ribbon controls location. It
    ''' does nothing when the page has no current ribbon.
    ''' </summary>
    Public Shared Sub AddButtonToRibbonMenu(ByVal _page As Page, ByVal MenuControlsId As String, ByVal btn As RibbonMenuButton)

        Dim ribbonInstance As SPRibbon = Microsoft.SharePoint.WebControls.SPRibbon.GetCurrent(_page)

        If ribbonInstance IsNot Nothing Then
            ribbonInstance.RegisterDataExtension(btn.SerializeToXMLNode, MenuControlsId & "._children")
        End If

    End Sub

    ''' <summary>
    ''' Any exception from creating or validating the licence is reduced to its message and thrown
    ''' again as a new Exception. On success the validated licence object is returned.
    ''' </summary>
    Public Shared Function ValidateLicence(ByVal version As String) As BELRELIO.Licencing.SharepointLicence

        'use whatever makes sense: featureId passed from activate, feature name passed from code that runs under the feature
        'in any,place you can use SPContext.Current.Web.Site.Features(SPContext.Current.FeatureID).DefinitionID or something simular
        Dim fid As String = "PowerWebForms"

        Dim errorMessage As String = "" 'we do this becuase we cannot rethrow exceptions when using javascript in SP

        Dim tmpLicence As BELRELIO.Licencing.SharepointLicence

        Try
            tmpLicence = New BELRELIO.Licencing.SharepointLicence(fid)
            'check the licence's key for this server
            tmpLicence.ValidateForAllServers(version)
        Catch ex As Exception
            errorMessage = ex.Message
        End Try

        If String.IsNullOrEmpty(errorMessage) = False Then Throw New Exception(errorMessage)

        Return tmpLicence

    End Function

    ''' <summary>
    ''' Validates with an empty version string.
    ''' </summary>
    Public Shared Function ValidateLicence() As BELRELIO.Licencing.SharepointLicence
        Return ValidateLicence("")
    End Function

   
End Class

'************************************************************************************************
'************************************************************************************************
'************************************************************************************************

Public Class RibbonMenuButton

    ''' <summary>
    ''' Builds a self-closing ribbon Button element. Image, label and tooltip values are
    ''' XML-escaped, while ID, Sequence, MenuItemId and Command are inserted as they are.
    ''' </summary>
    Public Function Serialize() As String

        Dim toReturn As String = ""

        toReturn = toReturn & "<Button ID = """ & Me.ID & """ Sequence=""" & Me.SequenceNum & """ "
        toReturn = toReturn & "Image32by32 = """ & System.Security.SecurityElement.Escape(Me.Image32x32URL) & """ "
        toReturn = toReturn & "LabelText=""" & System.Security.SecurityElement.Escape(Me.LabelText) & """ "
        toReturn = toReturn & "ToolTipTitle = """ & System.Security.SecurityElement.Escape(Me.ToolTipTitle) & """ "
        toReturn = toReturn & "ToolTipDescription = """ & System.Security.SecurityElement.Escape(Me.ToolTipDescription) & """ "
        toReturn = toReturn & "MenuItemId = """ & Me.MenuItemId & """ "
        toReturn = toReturn & "Command = """ & Me.CommandName & """ "
        toReturn = toReturn & " />"

        Return toReturn
    End Function

    ''' <summary>
    ''' Parses the serialized markup into a new XmlDocument and returns its root element. LoadXml
    ''' throws if the markup is not well-formed.
    ''' </summary>
    Public Function SerializeToXMLNode() As XmlNode

        Dim _dom As New XmlDocument
        _dom.LoadXml(Me.Serialize)
        Return _dom.DocumentElement

    End Function


    ''' <summary>
    ''' Properties default to "" so that Serialize never writes an unset value.
    ''' </summary>
    Public Property ID As String = ""
    Public Property SequenceNum As String = ""
    Public Property Image32x32URL As String = ""
    Public Property LabelText As String = ""
    Public Property ToolTipTitle As String = ""
    Public Property ToolTipDescription As String = ""
    Public Property MenuItemId As String = ""
    Public Property CommandName As String = "" 'to be used on the function set on CommandAction when using action to JS invoke Command
    ''' <summary>
    ''' Not serialized into the ribbon XML; it carries "NavigateURL" for
    ''' GenerateJSForDynamicButtons.
    ''' </summary>
    Public Property ExtraProperties As New Dictionary(Of String, String)

End Class
