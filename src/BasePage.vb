Namespace MinoLix.Web.UI
    ''' <summary>
    ''' Adds nothing to Page, so pages that derive from it behave as plain Web Forms pages.
    ''' </summary>
    Public Class BasePage
        Inherits System.Web.UI.Page
    End Class
End Namespace
