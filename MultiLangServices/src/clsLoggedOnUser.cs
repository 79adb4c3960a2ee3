namespace MultiLangServices
{
	public class clsLoggedOnUser
	{
		public string IpAddress { get; set; }

		/// <summary>
		/// Log-on date and time are separate strings; no format is enforced here.
		/// </summary>
		public string LogOnDate { get; set; }

		public string LogOnTime { get; set; }

		public string HostName { get; set; }
	}
}
