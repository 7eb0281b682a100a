' On a first, non-postback request, the page records a banner impression through a presenter built
' at Init, then redirects. The target depends on the AdImpression value and the "checkbox" query
' value. The presenter is given this page as its IReceiptViewImpression, and the page reads
' _isBannerTracked right after AddAdImpression returns. Init must run before Load so the presenter
' exists.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Imports System.Data.SqlClient
Imports System.Web.Profile

Partial Public Class CydeTec_EmailTracking
    Inherits MinoLix.Web.UI.BasePage
    Implements IRequiresSessionState
    Implements IReceiptViewImpression
    Private impressionPresenter As ImpressionPresenter
    ''' <summary>
    ''' A new page instance is created for each request, so this starts at 0 each time and the check
    ''' in Load passes on every non-postback.
    ''' </summary>
    Private pageLoadCount As Integer = 0
    ''' <summary>
    ''' Set only through the AdImpression setter and False until something assigns it.
    ''' </summary>
    Private _isBannerTracked As Boolean

    ''' <summary>
    ''' Gets or sets the AdImpression.
    ''' </summary>
    ''' <value>The AdImpression</value>
    Public WriteOnly Property AdImpression() As Boolean Implements IReceiptViewImpression.AdImpression
        Set(value As Boolean)
            _isBannerTracked = value
        End Set
    End Property
    ''' <summary>
    ''' Gets the profile.
    ''' </summary>
    ''' <value>Profile object.</value>
    Protected ReadOnly Property Profile As ProfileCommon
        Get
            Return CType(Context.Profile, ProfileCommon)
        End Get
    End Property

    ''' <summary>
    ''' Gets the application instance.
    ''' </summary>
    ''' <value>HttpApplication object.</value>
    Protected ReadOnly Property ApplicationInstance As HttpApplication
        Get
            Return Context.ApplicationInstance()
        End Get
    End Property

    Protected Sub CydeTec_EmailTracking_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        ' Passing Me lets the presenter reach this page through the interface.
        impressionPresenter = New ImpressionPresenter(Me)
    End Sub

    Protected Sub CydeTec_EmailTracking_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Dim checkOnline As String
        If Page.IsPostBack Then

        Else
            If pageLoadCount = 0 Then
                impressionPresenter.AddAdImpression(3, Profile.UserName, System.Web.HttpContext.Current.Request.Url.AbsoluteUri, "LORVOZA_Banner.jpg", 1, 0)
                pageLoadCount = 1
                checkOnline = Request.QueryString("checkbox")
                If _isBannerTracked Then
                    ' Any value of "checkbox" other than 1, text too, goes to the mail/fax page.
                    If (Val(checkOnline) = 1) Then
                        ' False does not end the response, so Load returns and the page lifecycle
                        ' continues.
                        System.Web.HttpContext.Current.Response.Redirect("~/CydeTec/User/OnlineReceipt.aspx", False)
                    Else
                        System.Web.HttpContext.Current.Response.Redirect("~/CydeTec/User/MailFaxReceipt.aspx", False)
                    End If
                Else
                    ' Reached whenever _isBannerTracked is still False after AddAdImpression.
                    System.Web.HttpContext.Current.Response.Redirect("~/Errors/Default.aspx", False)
                End If
            End If
        End If

    End Sub
End Class
