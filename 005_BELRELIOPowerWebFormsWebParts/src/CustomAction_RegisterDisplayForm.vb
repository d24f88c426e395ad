' Builds, for users who can manage the current list, a menu and a matching set of ribbon buttons
' for adding the PowerForms HTML component to a display form or restoring the form it replaced.
' After the licence check, the list's content types are grouped by display-form URL using
' Utils.GetFormURL. Each group becomes one menu item and one RibbonMenuButton, and
' Utils.IsHTMLComponentEnabledInURL decides whether the group gets a register or a restore action.
' The buttons go into the ribbon and share one generated JavaScript click handler. Any failure
' outside a single group shows one error entry instead of the menu.
Imports Microsoft.SharePoint

Public Class CustomAction_RegisterDisplayForm
    Inherits System.Web.UI.WebControls.WebControl

    Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub CreateChildControls()


        Try

            ' Throws when the licence does not validate, so the outer Catch shows the error entry
            ' instead of the menu.
            Utils.ValidateLicence()

            Dim _web As SPWeb = SPContext.Current.Web
            Dim _list As SPList = SPContext.Current.List

            ' Without a list context, or without ManageLists permission, the sub returns before
            ' adding any control, so nothing is rendered.
            If _list Is Nothing Then Exit Sub
            Dim listTitle As String = _list.Title
            If _list.DoesUserHavePermissions(SPBasePermissions.ManageLists) = False Then Exit Sub


            Dim _mainActionMenu As New Microsoft.SharePoint.WebControls.SubMenuTemplate

            _mainActionMenu.Text = "PowerForms HTML: View Item Form(s)"
            _mainActionMenu.ImageUrl = "/_layouts/BELRELIO/PowerWebForms/logo32x32.png"
            _mainActionMenu.Description = "Add or remove PowerForms HTML component for each content type's Display Form"

            'content types might have different form URL, we join them on a single menu item based on the form url
            Dim loadedFormUrlForCurrentContentType As String
            ' Groups content types that share a display form: if "Item" and "Task" both resolve to
            ' the same DispForm URL, they end up under one key and produce a single entry labelled
            ' "Content Type(s): [Item, Task]".
            Dim formUrlToContentTypes As New Dictionary(Of String, List(Of SPContentType))
            For Each ct As SPContentType In _list.ContentTypes
                loadedFormUrlForCurrentContentType = (Utils.GetFormURL(_list, ct.Name, Utils.SharepointFormType.DispForm))
                ' A content type whose form URL comes back empty gets no menu entry.
                If Not String.IsNullOrEmpty(loadedFormUrlForCurrentContentType) Then
                    If Not formUrlToContentTypes.ContainsKey(loadedFormUrlForCurrentContentType) Then
                        formUrlToContentTypes.Add(loadedFormUrlForCurrentContentType, New List(Of SPContentType))
                    End If

                    If Not formUrlToContentTypes(loadedFormUrlForCurrentContentType).Contains(ct) Then
                        formUrlToContentTypes(loadedFormUrlForCurrentContentType).Add(ct)
                    End If

                End If
            Next

            ' Numbering starts at 1 for each URL group, giving button IDs ending in 1, 2, 3… and
            ' ribbon sequences 10, 20, 30….
            Dim FormGroupIndex As Integer = 0
            Dim _ribbonButtons As New List(Of RibbonMenuButton)

            For Each ctFormURL As String In formUrlToContentTypes.Keys

                FormGroupIndex = FormGroupIndex + 1

                Dim _RegAction As New Microsoft.SharePoint.WebControls.MenuItemTemplate
                Dim _setNavigateUrl As String = ""

                Try

                    ' A form that already holds the HTML web part gets a restore action; otherwise
                    ' it gets a register action. Both send the list ID, the encoded current URL as
                    ' Source, and only the first content type ID of the group.
                    If Utils.IsHTMLComponentEnabledInURL(_list, ctFormURL) = True Then

                        _setNavigateUrl = _web.Url & "/_layouts/BELRELIO/PowerWebForms/RegisterPowerWebFormsPage.aspx?action=RestoreDisplay&listId=" & _list.ID.ToString & "&Source=" & Me.Context.Server.UrlEncode(Me.Context.Request.Url.ToString) & "&IsHTML=True&ContentTypeName=" & Me.Context.Server.UrlDecode(formUrlToContentTypes(ctFormURL)(0).Id.ToString)

                        With _RegAction
                            .Text = "Content Type(s): [" & Utils.ConcatContentTypeNames(formUrlToContentTypes(ctFormURL)) & "]. Restore SP Form for Display Item"

                            .Title = .Text
                            .Description = "Remove PowerForms HTML component from DispForm.aspx and restore the previous web parts for these content types."
                            .ImageUrl = "/_layouts/BELRELIO/PowerWebForms/powerforms_display_form_restore.png"
                            ' Single quotes in the description are swapped for double quotes so
                            ' the JavaScript string literal stays intact; returning false when the
                            ' user cancels stops navigation.
                            .ClientOnClickScript = "if (!window.confirm('Are you sure you want to " & (.Description & "").Replace("'", """") & "?')){return(false);};document.location.href='" & _setNavigateUrl & "';"
                        End With

                    Else

                        _setNavigateUrl = _web.Url & "/_layouts/BELRELIO/PowerWebForms/RegisterPowerWebFormsPage.aspx?action=RegisterDisplay&listId=" & _list.ID.ToString & "&Source=" & Me.Context.Server.UrlEncode(Me.Context.Request.Url.ToString) & "&IsHTML=True&ContentTypeName=" & Me.Context.Server.UrlDecode(formUrlToContentTypes(ctFormURL)(0).Id.ToString)


                        With _RegAction

                            .Text = "Content Type(s): [" & Utils.ConcatContentTypeNames(formUrlToContentTypes(ctFormURL)) & "]. Register Power Forms HTML for Display Item"

                            .Title = .Text
                            .Description = "Replace the existing DispForm.aspx with an HTML Power Form for these content types"
                            .ImageUrl = "/_layouts/BELRELIO/PowerWebForms/powerforms_display_form.png"
                            .ClientOnClickScript = "if (!window.confirm('Are you sure you want to " & (.Description & "").Replace("'", """") & "?')){return(false);};document.location.href='" & _setNavigateUrl & "';"
                        End With

                    End If

                Catch ex As Exception
                    ' When the form cannot be read, the entry still appears with the error in its
                    ' description, but it has no navigate URL and no click script.
                    With _RegAction
                        .Text = "Content Type(s): [" & Utils.ConcatContentTypeNames(formUrlToContentTypes(ctFormURL)) & "]. "
                        .Title = .Text
                        .Description = "Error reading url " & ctFormURL & ": " & ex.Message

                    End With
                End Try

                _mainActionMenu.Controls.Add(_RegAction)

                Dim btn As New RibbonMenuButton
                With btn
                    .ID = "BELRELIO.PowerWebForms.RibbonActions.RibbonActionsGroup.mnu_DisplayActions.Button" & FormGroupIndex

                    ' The navigate URL is stored here because GenerateJSForDynamicButtons reads
                    ' "NavigateURL" to build each switch case.
                    .ExtraProperties.Add("NavigateURL", _setNavigateUrl)
                    .Image32x32URL = _RegAction.ImageUrl
                    .LabelText = _RegAction.Text
                    .ToolTipTitle = _RegAction.Text
                    .ToolTipDescription = _RegAction.Description
                    ' This MenuItemId is the key the generated JavaScript switch matches on.
                    .MenuItemId = .ID & "_Menu"
                    .SequenceNum = (FormGroupIndex * 10).ToString
                    ' The click script is empty only on the error path, and an empty command
                    ' leaves that button without the JavaScript handler.
                    If _RegAction.ClientOnClickScript = "" Then
                        .CommandName = "" 'this means use just link
                    Else
                        .CommandName = "BELRELIO.PowerWebForms.RibbonActions.DisplayItemHandler"
                    End If
                End With

                _ribbonButtons.Add(btn)

            Next


            ' Buttons are registered only after the loop, as children of the mnu_DisplayActions
            ' controls area.
            For Each _btn As RibbonMenuButton In _ribbonButtons
                Utils.AddButtonToRibbonMenu(Page, "BELRELIO.PowerWebForms.RibbonActions.RibbonActionsGroup.mnu_DisplayActions.Controls", _btn)
            Next

            ' One JavaScript function serves every button, choosing the target URL by menu item
            ' ID.
            Utils.GenerateJSForDynamicButtons(Page, _ribbonButtons, "BELRELIOPowerWebFormsHandleDisplayItemClick")

            Me.Controls.Add(_mainActionMenu)

        Catch ex As Exception
            ' Error path: adds a single "PowerForms HTML Error" entry carrying the exception
            ' message. Its ribbon button has a fixed ID, an empty command and an empty navigate
            ' URL, and no JavaScript function is generated.
            Dim _actionError As New Microsoft.SharePoint.WebControls.MenuItemTemplate
            _actionError.Text = "PowerForms HTML Error"
            _actionError.Title = _actionError.Text
            _actionError.Description = ex.Message
            Me.Controls.Add(_actionError)

            Dim btn As New RibbonMenuButton
            With btn
                .ID = "BELRELIO.PowerWebForms.RibbonActions.RibbonActionsGroup.mnu_DisplayActions.ButtonError"

                .ExtraProperties.Add("NavigateURL", "")
                .Image32x32URL = _actionError.ImageUrl
                .LabelText = _actionError.Text
                .ToolTipTitle = _actionError.Text
                .ToolTipDescription = _actionError.Description
                .MenuItemId = .ID & "_Menu"
                .SequenceNum = 10
                .CommandName = ""
            End With
            Utils.AddButtonToRibbonMenu(Page, "BELRELIO.PowerWebForms.RibbonActions.RibbonActionsGroup.mnu_DisplayActions.Controls", btn)

        End Try


    End Sub

End Class
