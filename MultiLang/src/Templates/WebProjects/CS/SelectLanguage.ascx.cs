using System;
using System.Globalization;
using System.Threading;
using System.Web;
using System.Web.UI.WebControls;

/// <summary>
/// Multi-Language: a list of the supported languages (MultiLang.ml.SupportedCultures); the choice is kept in a cookie.
/// ApplyCulture, called from a page's InitializeCulture, sets it for the whole request; the control itself sets it
/// for the rest of the request it is on. The list is found by its ID, so the control also builds in a web application,
/// which has no generated field for it.
/// </summary>
public partial class SelectLanguage : System.Web.UI.UserControl
{
  private const string CookieName = "MultiLangCulture"; //MLHIDE

  private DropDownList Languages { get { return (DropDownList)FindControl("lstLanguages"); } } //MLHIDE

  public static void ApplyCulture()
  {
    HttpCookie Cookie = HttpContext.Current.Request.Cookies[CookieName];
    if (Cookie != null && Array.IndexOf(MultiLang.ml.SupportedCultures, Cookie.Value) >= 0)
    {
      Thread.CurrentThread.CurrentUICulture = new CultureInfo(Cookie.Value);
      Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture(Cookie.Value);
    }
  }

  protected override void OnInit(EventArgs e)
  {
    base.OnInit(e);
    ApplyCulture();
    foreach (string Name in MultiLang.ml.SupportedCultures)
      Languages.Items.Add(new ListItem(new CultureInfo(Name).NativeName, Name));
    if (!IsPostBack)
    {
      ListItem Item = Languages.Items.FindByValue(CultureInfo.CurrentUICulture.Name);
      if (Item != null) Item.Selected = true;
    }
    Languages.SelectedIndexChanged += lstLanguages_SelectedIndexChanged;
  }

  private void lstLanguages_SelectedIndexChanged(object sender, EventArgs e)
  {
    Response.Cookies.Add(new HttpCookie(CookieName, Languages.SelectedValue) { Expires = DateTime.Now.AddYears(1) });
    Response.Redirect(Request.RawUrl);
  }
}
