namespace CoreWebApp.Models
{
    public class StockReport
    {
        public string Title()
        {
            return "Stock on hand";
        }

        public string Footer()
        {
            return "Counted at closing";
        }
    }
}
