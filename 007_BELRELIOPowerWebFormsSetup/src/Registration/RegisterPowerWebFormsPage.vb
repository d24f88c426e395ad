Imports System.Web.UI
Imports Microsoft.SharePoint

''' <summary>
''' RegisterPowerWebFormsPage.aspx: places (RegisterDisplay, RegisterEdit, RegisterNew) or removes
''' (RestoreDisplay) the PowerWebForms web part on a form of the list listId for the content type
''' ContentTypeName, then returns to Source. A failure is the page's error.
''' </summary>
Public Class RegisterPowerWebFormsPage
    Inherits Page

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Dim action As String = Request.QueryString("action")
        Dim formType As SharepointFormType
        Select Case action
            Case "RegisterDisplay", "RestoreDisplay"
                formType = SharepointFormType.DispForm
            Case "RegisterEdit"
                formType = SharepointFormType.EditForm
            Case "RegisterNew"
                formType = SharepointFormType.NewForm
            Case Else
                Throw New ArgumentException("Unknown action: " & action)
        End Select
        RegisterPowerFormsOnList_OM(SPContext.Current.Web, Request.QueryString("listId"), formType, Request.QueryString("ContentTypeName"), action = "RestoreDisplay")
        Response.Redirect(Request.QueryString("Source"))
    End Sub

End Class
