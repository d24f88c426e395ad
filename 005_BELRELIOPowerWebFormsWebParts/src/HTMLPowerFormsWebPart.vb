' Renders a SharePoint web part that hosts a list-bound form, driven by shared, personalizable
' properties set in the tool pane. At render time it checks that a list name is set and collects
' site URLs, request parameters and property values. It then builds one of two outputs: a
' controller page URL loaded in an iframe, or a layouts HTML template with its placeholders filled
' in. It can also show that markup as escaped text for debugging, and it hides ribbon elements
' through startup scripts. Any exception during rendering is caught, and its message is written in
' place of the form.
Imports System
Imports System.Collections.Generic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.SharePoint.WebControls
Imports Microsoft.SharePoint
Imports BELRELIO.PowerWebForms.Utils
Imports System.Web.UI.WebControls.WebParts
Imports System.Runtime.InteropServices
Imports Microsoft.SharePoint.WebPartPages
Imports System.ComponentModel
Imports Microsoft.SharePoint.Utilities
Imports System.IO
Imports System.Web

''' <summary>
''' A webpart that provides various functions for Debugging and Starting BELRELIO Powerforms
''' </summary>
<Guid("3ef05961-58a2-4464-ae13-94afc609db86")> _
    Public Class HTMLPowerFormsWebPart
    Inherits WebPart
    '
#Region "Properties"
    '                     
    Private _ListSiteURL As String
    ''' <summary>
    ''' Optional site that holds the list. When it is empty, Render uses the URL of the current web
    ''' instead.
    ''' </summary>
    <WebBrowsable(True), Personalizable(PersonalizationScope.Shared)> _
    <Browsable(True)> _
    <Description("The url of the site where the list is contained.")> _
    <FriendlyNameAttribute("List Site URL")> _
    <WebPartStorage(Storage.Shared)> _
    <Category("Binding Details")> _
    Public Property ListSiteURL() As String
        Get
            Return _ListSiteURL
        End Get
        Set(ByVal value As String)
            _ListSiteURL = value
        End Set
    End Property

    Private _ListName As String
    ''' <summary>
    ''' Required: Render throws when this is Nothing or empty, and the catch block writes that
    ''' message to the page.
    ''' </summary>
    <WebBrowsable(True), Personalizable(PersonalizationScope.Shared)> _
  <Browsable(True)> _
  <Description("The list that is bound to the form.")> _
  <FriendlyNameAttribute("List Name")> _
  <WebPartStorage(Storage.Shared)> _
    <Category("Binding Details")> _
  Public Property ListName() As String
        Get
            Return _ListName
        End Get
        Set(ByVal value As String)
            _ListName = value
        End Set
    End Property

    Private _ShowHTMLOutput As Boolean
    ''' <summary>
    ''' When true, Render HTML-encodes the finished form markup inside a pre block, so it shows as
    ''' text. The ribbon style and the hidden info div are added after this wrapping, so they still
    ''' take effect.
    ''' </summary>
    <WebBrowsable(True), Personalizable(PersonalizationScope.Shared)> _
  <Browsable(True)> _
  <Description("If this option is checked, the full html output source of the HTML component is shown.")> _
  <FriendlyNameAttribute("Show HTML output for Debug")> _
  <WebPartStorage(Storage.Shared)> _
    <Category("Binding Details")> _
  Public Property ShowHTMLOutput() As Boolean
        Get
            Return _ShowHTMLOutput
        End Get
        Set(ByVal value As Boolean)
            _ShowHTMLOutput = value
        End Set
    End Property

    Private _DisplayMode As Boolean
    ''' <summary>
    ''' Sent to the form as the literal string "true" or "false" in the view-mode value.
    ''' </summary>
    <WebBrowsable(True), Personalizable(PersonalizationScope.Shared)> _
  <Browsable(True)> _
  <Description("If this option is checked, the PowerForm is shown in Display/ReadOnly mode.")> _
  <FriendlyNameAttribute("Display Mode")> _
  <WebPartStorage(Storage.Shared)> _
    <Category("Binding Details")> _
  Public Property DisplayMode() As Boolean
        Get
            Return _DisplayMode
        End Get
        Set(ByVal value As Boolean)
            _DisplayMode = value
        End Set
    End Property

    Private _HideExistingRibbon As Boolean
    ''' <summary>
    ''' When true, the whole ribbon row is hidden. Opening the page with IsDlg=1 has the same
    ''' effect. Otherwise only the edit command groups are hidden.
    ''' </summary>
    <WebBrowsable(True), Personalizable(PersonalizationScope.Shared)> _
  <Browsable(True)> _
  <Description("If this option is checked, the ribbon menu in the current page is ALWAYS hidden when this web part is visible.")> _
  <FriendlyNameAttribute("Hide Existing Ribbon")> _
  <WebPartStorage(Storage.Shared)> _
    <Category("Binding Details")> _
  Public Property HideExistingRibbon() As Boolean
        Get
            Return _HideExistingRibbon
        End Get
        Set(ByVal value As Boolean)
            _HideExistingRibbon = value
        End Set
    End Property

    Private _OpenDesignMode As OpenDesignModes = OpenDesignModes.Default
    ''' <summary>
    ''' Passed on by its enum member name through ToString, so renaming a member changes the value
    ''' the form receives.
    ''' </summary>
    <WebBrowsable(True), Personalizable(PersonalizationScope.Shared)> _
   <Browsable(True)> _
   <Description("This option is to override default form options.")> _
   <FriendlyNameAttribute("Open/Design Mode")> _
   <WebPartStorage(Storage.Shared)> _
     <Category("Binding Details")> _
   Public Property OpenDesignMode() As OpenDesignModes
        Get
            Return _OpenDesignMode
        End Get
        Set(ByVal value As OpenDesignModes)
            _OpenDesignMode = value
        End Set
    End Property


    Private _ExcludeColumns As String
    ''' <summary>
    ''' Passed through as typed: URL-encoded in iframe mode and inserted raw into the template.
    ''' Render never splits it on semicolons.
    ''' </summary>
    <WebBrowsable(True), Personalizable(PersonalizationScope.Shared)> _
  <Browsable(True)> _
  <Description("Manually exclude columns from list design. Type the internal columns names separated by semicolons")> _
  <FriendlyNameAttribute("Excluded Columns")> _
  <WebPartStorage(Storage.Shared)> _
    <Category("Binding Details")> _
  Public Property ExcludeColumns() As String
        Get
            Return _ExcludeColumns
        End Get
        Set(ByVal value As String)
            _ExcludeColumns = value
        End Set
    End Property

    Private _IFrameMode As IFrameModes = IFrameModes.Auto
    ''' <summary>
    ''' Yes always uses the iframe. Auto uses it only for old Internet Explorer (see Render). No,
    ''' and Auto on any other browser, use the no-frame template.
    ''' </summary>
    <WebBrowsable(True), Personalizable(PersonalizationScope.Shared)> _
   <Browsable(True)> _
   <Description("If this option is set to Yes, PowerWebForm opens in an IFrame, following the HTMLTemplate.html file in Layouts. If set to No, it renders with HTMLTemplateNoFrame.html. If set to Auto, the web part decides the iframe-mode according to browser capabilities.")> _
   <FriendlyNameAttribute("Open form in IFrame")> _
   <WebPartStorage(Storage.Shared)> _
     <Category("Binding Details")> _
   Public Property IFrameMode() As IFrameModes
        Get
            Return _IFrameMode
        End Get
        Set(ByVal value As IFrameModes)
            _IFrameMode = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Adds no child controls; all markup is built as one string in Render.
    ''' </summary>
    Protected Overrides Sub CreateChildControls()
        MyBase.CreateChildControls()
    End Sub

    ''' <summary>
    ''' Every path writes the form markup followed by the hidden info div, or only an exception
    ''' message if something throws.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        Try
            If String.IsNullOrEmpty(Me.ListName) Then
                Throw New Exception("No list name is provided. Please open the properties pane of the web part to input a list name in the Binding Info section")
            End If

            ' The root site collection URL is the base for both the XAP path and the controller
            ' page, even when the list is on a subsite.
            Dim _pf_RootSiteCollectionURL As String = SPContext.Current.Site.Url
            Dim _pf_XAPLocation As String = SPContext.Current.Site.Url + "/BELRELIO PowerForms Binaries/BELRELIO.PowerWebForms.Designer.xap"
            ' IIf returns Object, so ToString turns the chosen URL back into a string.
            Dim _pf_ListSiteURL As String = IIf(String.IsNullOrEmpty(Me.ListSiteURL), SPContext.Current.Web.Url, Me.ListSiteURL).ToString()
            Dim _pf_ProductVersion As String = BELRELIO.PowerWebForms.Utils.ApplicationVersion.ToString()
            Dim _pf_ConfigurationListName As String = "BELRELIO PowerWebForms Customizations"

            Dim _pf_CustomizationName As String
            If (Not Microsoft.SharePoint.SPContext.Current.Web.CurrentUser Is Nothing) Then
                _pf_CustomizationName = Microsoft.SharePoint.SPContext.Current.Web.CurrentUser.LoginName
            End If
            Dim output As String = ""

            ' Only Yes sets this here; Auto is decided by the browser check below, and No leaves
            ' it false.
            Dim isIFrame As Boolean = False
            If (Me.IFrameMode = IFrameModes.Yes) Then
                isIFrame = True
            End If

            ' The empty default keeps the Contains check below working when the request has no
            ' User-Agent header.
            Dim UserAgent As String = ""
            If System.Web.HttpContext.Current.Request.UserAgent IsNot Nothing Then
                UserAgent = System.Web.HttpContext.Current.Request.UserAgent.ToString
            End If

            ' Example: Browser "IE", MajorVersion 7, a user agent without "Trident" and mode Auto
            ' gives the iframe. If the same request's agent contains "Trident", the template is
            ' used even though the reported version is below 8.
            If (HttpContext.Current.Request.Browser.Browser = "IE" AndAlso HttpContext.Current.Request.Browser.MajorVersion < 8 AndAlso Not UserAgent.Contains("Trident") AndAlso Me.IFrameMode = IFrameModes.Auto) Then
                isIFrame = True
            End If

            ' Hidden div that records the detected browser name and major version. It is appended
            ' after the output on both paths.
            Dim str_addingHTMLInfo As String = "<div style='display:none;' id='_belrelio_pf_info'>"
            str_addingHTMLInfo += ("Browser: " + HttpContext.Current.Request.Browser.Browser)
            str_addingHTMLInfo += ";BrowserVersion: " + CType(HttpContext.Current.Request.Browser.MajorVersion, String)
            str_addingHTMLInfo += "</div>"


            If isIFrame Then

                ' Everything the form needs is passed to the controller page as query parameters,
                ' and each value is URL-encoded.
                output = _pf_RootSiteCollectionURL + "/_layouts/BELRELIO/PowerWebForms/BELRELIOPowerWebFormsController.aspx?Action=OutputHTMLContent"
                output += "&_pf_XAPLocation=" + HttpUtility.UrlEncode(_pf_XAPLocation)
                output += "&_pf_RootSiteCollectionURL=" + HttpUtility.UrlEncode(_pf_RootSiteCollectionURL)
                output += "&_pf_ListName=" + HttpUtility.UrlEncode(Me.ListName)
                output += "&_pf_SiteURL=" + HttpUtility.UrlEncode(_pf_ListSiteURL)
                output += "&_pf_ConfListName=" + HttpUtility.UrlEncode(_pf_ConfigurationListName)
                output += "&_pf_ViewMode=" + HttpUtility.UrlEncode(IIf(Me.DisplayMode, "true", "false").ToString())

                ' "_ID" takes precedence over "ID"; if neither is present, the item ID is an empty
                ' string.
                Dim _ID As String = If(HttpContext.Current.Request("_ID"), "")
                If (String.IsNullOrEmpty(_ID)) Then
                    _ID = If(HttpContext.Current.Request("ID"), "")
                End If

                output += "&_pf_ItemID=" + HttpUtility.UrlEncode(_ID)

                output += "&_pf_OpenDesignMode=" + HttpUtility.UrlEncode((_OpenDesignMode.ToString))
                output += "&_pf_ExcludeColumns=" + HttpUtility.UrlEncode(Me.ExcludeColumns)

                Dim versionNo As Integer = 0
                ' A missing VersionNo gives 0. A non-numeric value makes Convert.ToInt32 throw, so
                ' the whole part shows only that exception message.
                If Not HttpContext.Current.Request("VersionNo") Is Nothing Then versionNo = Convert.ToInt32(HttpContext.Current.Request("VersionNo"))
                output += "&_pf_VersionNo=" + HttpUtility.UrlEncode(versionNo.ToString())

                output += "&_pf_RootFolder=" + HttpUtility.UrlEncode(System.Web.HttpContext.Current.Request("RootFolder"))
                Dim type As String = HttpContext.Current.Request("Type")
                If type Is Nothing Then type = ""
                Dim IsNewFolder As String = "false"
                ' Only Type=1 marks a new folder; any other value, or none, gives "false".
                If type = "1" Then IsNewFolder = "true"

                output += "&_pf_IsNewFolder=" + HttpUtility.UrlEncode(IsNewFolder)
                output += "&_pf_ContentTypeId=" + HttpUtility.UrlEncode(System.Web.HttpContext.Current.Request("ContentTypeId"))

                output += "&_pf_CustomizationId=" + HttpUtility.UrlEncode(HttpContext.Current.Request("PWFCustomizationId"))
                output += "&_pf_ProductVersion=" + HttpUtility.UrlEncode(_pf_ProductVersion)

                Dim _pf_Width As String
                ' Empty Width and Height default to 100% and 600px. Set units are written through
                ' Unit.ToString, for example "400px".
                If Width.IsEmpty Then
                    _pf_Width = "100%"
                Else
                    _pf_Width = Width.ToString()
                End If
                Dim _pf_Height As String
                If Height.IsEmpty Then
                    _pf_Height = "600px"
                Else
                    _pf_Height = Height.ToString()
                End If
                output += "&_pf_Width=" + HttpUtility.UrlEncode(_pf_Width)
                output += "&_pf_Height=" + HttpUtility.UrlEncode(_pf_Height)

                ' Every incoming query string pair is forwarded again under its own name. The
                ' controller therefore receives both the _pf_ values and the originals, such as
                ' ID.
                For Each key As String In HttpContext.Current.Request.QueryString.Keys
                    output += "&" & HttpUtility.UrlEncode(key) & "=" + HttpUtility.UrlEncode(System.Web.HttpContext.Current.Request.QueryString(key))
                Next


                ' A fresh GUID makes each frame URL different, so the browser requests it again
                ' instead of reusing an earlier response.
                output += "&_pf_tmp=" + Guid.NewGuid.ToString

                Dim url As String = output

                ' The computed size goes into both the inline style and the width attribute. The
                ' inner div is the text shown by browsers that do not render iframes.
                output = "<iframe id=""_belrelio_pf_frame"" frameBorder=""0"" style=""height:" + _pf_Height + ";width:" + _pf_Width + """ width=""" + _pf_Width + """ src=""" + url + """ >"
                output += "<div class=""UserGeneric"">The current browser does not support Web pages that contain the IFRAME element. To use this Web Part, you must use a browser that supports this element, such as Internet Explorer version 5 or later.</div>"
                output += "</iframe>"

            Else
                ' The template is read from the SharePoint hive on every render. If the file
                ' cannot be read, the exception goes to the catch block.
                output = File.ReadAllText(SPUtility.GetGenericSetupPath("TEMPLATE\LAYOUTS\BELRELIO\PowerWebForms") + "\HTMLTemplateNoFrame.html")
                ' Replace substitutes every occurrence of each token, and a token missing from the
                ' template is simply ignored.
                output = output.Replace("{_pf_XAPLocation}", _pf_XAPLocation)
                output = output.Replace("{_pf_RootSiteCollectionURL}", _pf_RootSiteCollectionURL)
                output = output.Replace("{_pf_ListName}", Me.ListName)
                output = output.Replace("{_pf_SiteURL}", _pf_ListSiteURL)
                output = output.Replace("{_pf_ConfListName}", _pf_ConfigurationListName)
                output = output.Replace("{_pf_ViewMode}", IIf(Me.DisplayMode, "true", "false").ToString())

                Dim _ID As String = If(HttpContext.Current.Request("_ID"), "")
                If (String.IsNullOrEmpty(_ID)) Then
                    _ID = If(HttpContext.Current.Request("ID"), "")
                End If

                ' Values are inserted with different encodings: the item ID is URL-encoded, the
                ' other request values below are HTML-encoded, and the property values are
                ' inserted as entered.
                output = output.Replace("{_pf_ItemID}", HttpUtility.UrlEncode(_ID))
                output = output.Replace("{_pf_OpenDesignMode}", _OpenDesignMode.ToString())
                output = output.Replace("{_pf_ExcludeColumns}", Me.ExcludeColumns)
                Dim versionNo As Integer = 0
                If Not HttpContext.Current.Request("VersionNo") Is Nothing Then versionNo = Convert.ToInt32(HttpContext.Current.Request("VersionNo"))
                output = output.Replace("{_pf_VersionNo}", versionNo.ToString())
                output = output.Replace("{_pf_RootFolder}", HttpUtility.HtmlEncode(HttpContext.Current.Request("RootFolder")))
                Dim type As String = HttpContext.Current.Request("Type")
                If type Is Nothing Then type = ""
                Dim IsNewFolder As String = "false"
                If type = "1" Then IsNewFolder = "true"
                output = output.Replace("{_pf_IsNewFolder}", IsNewFolder)
                output = output.Replace("{_pf_ContentTypeId}", HttpUtility.HtmlEncode(HttpContext.Current.Request("ContentTypeId")))

                output = output.Replace("{_pf_CustomizationId}", HttpUtility.HtmlEncode(HttpContext.Current.Request("PWFCustomizationId")))
                output = output.Replace("{_pf_ProductVersion}", _pf_ProductVersion)
                ' On this path the width is always 100%. The height is 600px when Height is empty
                ' and "auto" otherwise. Example: Height 400px gives "auto", so the configured
                ' number itself is not used.
                Dim _pf_Width As String = "100%"
                Dim _pf_Height As String
                If Height.IsEmpty Then _pf_Height = "600px" Else _pf_Height = "auto"
                output = output.Replace("{_pf_Width}", _pf_Width)
                output = output.Replace("{_pf_Height}", _pf_Height)


            End If


            If (ShowHTMLOutput) Then
                output = "<pre>" + HttpUtility.HtmlEncode(output) + "</pre>"
            End If

            ' GetCurrent returns Nothing on pages without a ribbon. Both branches below check for
            ' that before registering ribbon scripts.
            Dim ribbon = SPRibbon.GetCurrent(Me.Page)
            Dim IsPopupWindow As Boolean = False
            ' IsDlg=1 marks the page as opened in a SharePoint dialog, and it is handled the same
            ' way as HideExistingRibbon.
            If If(Me.Page.Request.QueryString("IsDlg"), "") = "1" Then
                IsPopupWindow = True
            End If


            ' The helper collapses an element by id and does nothing when the id is absent. It is
            ' registered before the calls that use it, because startup scripts are emitted in
            ' registration order. A repeated type and key pair is registered only once.
            Me.Page.ClientScript.RegisterStartupScript(Me.GetType, "belrelio_hide_function", "function belrelio_hide_elem(str_id){var tmp=document.getElementById(str_id); if (tmp) {tmp.style.height='0px';tmp.style.display='none';} }", True)

            ' Or evaluates both operands; either one being true selects full ribbon hiding.
            If Me.HideExistingRibbon Or IsPopupWindow Then
                If Not (ribbon Is Nothing) Then
                    ' Collapses the ribbon row by id, and the added style also collapses both
                    ' ribbon top bars.
                    Me.Page.ClientScript.RegisterStartupScript(Me.GetType, "belrelio_hide_ribbon", "belrelio_hide_elem('s4-ribbonrow');", True)
                    output += "<style>.ms-cui-topBar1 {height:0px;display:none;} .ms-cui-topBar2 {height:0px;display:none;}</style>  "
                End If
            Else
                'Otherwise - hide the Save buttons and Close'
                If Not (ribbon Is Nothing) Then

                    ' Element ids of the Commit, Actions, SpellCheck and Clipboard groups, for
                    ' both list forms and document library forms. Each id becomes one
                    ' belrelio_hide_elem call in a single startup script.
                    Dim tagIDs As New List(Of String)
                    tagIDs.Add("Ribbon.ListForm.Edit.Commit")
                    tagIDs.Add("Ribbon.ListForm.Edit.Actions")
                    tagIDs.Add("Ribbon.ListForm.Edit.SpellCheck")
                    tagIDs.Add("Ribbon.ListForm.Edit.Clipboard")

                    tagIDs.Add("Ribbon.DocLibListForm.Edit.Commit")
                    tagIDs.Add("Ribbon.DocLibListForm.Edit.Actions")
                    tagIDs.Add("Ribbon.DocLibListForm.Edit.SpellCheck")
                    tagIDs.Add("Ribbon.DocLibListForm.Edit.Clipboard")

                    Dim js As String = ""
                    For Each t In tagIDs
                        js += "belrelio_hide_elem('" + t + "');"
                    Next
                    Me.Page.ClientScript.RegisterStartupScript(Me.GetType, "belrelio_hide_buttons", js, True)
                End If
            End If
            ' The info div goes after the form markup, so it also follows the pre block when debug
            ' output is on.
            writer.Write(output + str_addingHTMLInfo)
        Catch ex As Exception
            ' Any failure, including the missing list name, replaces the whole web part with the
            ' exception message text.
            writer.Write(ex.Message)
        End Try
    End Sub

End Class
