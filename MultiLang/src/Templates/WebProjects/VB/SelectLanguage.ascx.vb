Imports System.Globalization
Imports System.Threading
Imports System.Web

''' <summary>
''' Multi-Language: a list of the supported languages (MLString.SupportedCultures); the choice is kept in a cookie.
''' ApplyCulture, called from a page's InitializeCulture, sets it for the whole request; the control itself sets it
''' for the rest of the request it is on. The list is found by its ID, so the control also builds in a web application,
''' which has no generated field for it.
''' </summary>
Partial Class SelectLanguage
  Inherits System.Web.UI.UserControl

  Private Const CookieName As String = "MultiLangCulture" 'MLHIDE

  Private ReadOnly Property Languages As UI.WebControls.DropDownList
    Get
      Return CType(FindControl("lstLanguages"), UI.WebControls.DropDownList) 'MLHIDE
    End Get
  End Property

  Public Shared Sub ApplyCulture()
    Dim Cookie As HttpCookie = HttpContext.Current.Request.Cookies(CookieName)
    If Cookie IsNot Nothing AndAlso Array.IndexOf(MLString.SupportedCultures, Cookie.Value) >= 0 Then
      Thread.CurrentThread.CurrentUICulture = New CultureInfo(Cookie.Value)
      Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture(Cookie.Value)
    End If
  End Sub

  Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
    ApplyCulture()
    AddHandler Languages.SelectedIndexChanged, AddressOf lstLanguages_SelectedIndexChanged
    For Each Name As String In MLString.SupportedCultures
      Languages.Items.Add(New UI.WebControls.ListItem(New CultureInfo(Name).NativeName, Name))
    Next
    If Not IsPostBack Then
      Dim Item = Languages.Items.FindByValue(CultureInfo.CurrentUICulture.Name)
      If Item IsNot Nothing Then Item.Selected = True
    End If
  End Sub

  Private Sub lstLanguages_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    Response.Cookies.Add(New HttpCookie(CookieName, Languages.SelectedValue) With {.Expires = DateTime.Now.AddYears(1)})
    Response.Redirect(Request.RawUrl)
  End Sub

End Class
