using Microsoft.AspNetCore.Mvc;
using Microsoft.Extensions.Localization;

namespace CoreWebApp.Controllers
{
    public class HomeController : Controller
    {
        private readonly IStringLocalizer<HomeController> _localizer;

        public HomeController(IStringLocalizer<HomeController> localizer)
        {
            _localizer = localizer;
        }

        public IActionResult Index()
        {
            ViewData["Message"] = "Welcome to the shop";
            return View();
        }
    }
}
