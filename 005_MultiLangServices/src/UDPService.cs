using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Windows;

namespace MultiLangServices
{
	public class UDPService
	{
		private enum enumParts
		{
			epCOMMAND = 0,
			epLOGON_DATE = 1,
			epLOGON_TIME = 2,
			epLICENSE_KEY = 3,
			epHOST_NAME = 4
		}

		private const char aclPDU_PARAM_SEPARATOR = '|';

		private const string aclPDU_COMMAND_REQUEST_LOGOFF = "LOGOFF";

		private const string aclPDU_COMMAND_REQUEST_UPDATE = "REQUEST_UPDATE";

		private const string aclPDU_COMMAND_REPLY_UPDATE = "REPLY_UPDATE";

		public static List<clsLoggedOnUser> LoggedOnUsers;

		private static UdpClient m_Client;

		private static int m_Port;

		private static string m_MyLogonDate;

		private static string m_MyLogonTime;

		private static Timer m_Timer;

		private static string m_szHostName;

		private static IPAddress m_GroupAddress;

		private static IPHostEntry m_LocalHost;

		private static IPEndPoint m_RemoteEP;

		private static char[] Delimiters = new char[] { '|' };

		public static void InitializeAndLogOn(int Port = 1261)
		{
			m_Port = Port;
			m_MyLogonDate = DateTime.Now.ToShortDateString();
			m_MyLogonTime = DateTime.Now.ToShortTimeString();
			m_szHostName = Dns.GetHostName();
			m_LocalHost = Dns.GetHostEntry(m_szHostName);
			LoggedOnUsers = new List<clsLoggedOnUser>();
			try
			{
				if (m_Client == null)
				{
					m_Client = new UdpClient(Port);
					m_GroupAddress = IPAddress.Parse("224.0.0.1");
					m_Client.JoinMulticastGroup(m_GroupAddress);
					m_RemoteEP = new IPEndPoint(m_GroupAddress, m_Port);
					new Thread(ListenerThreadMain).Start();
				}
				SendData("REQUEST_UPDATE", m_MyLogonDate, m_MyLogonTime, RegistrySettings.LicenseKey, m_LocalHost.HostName);
				m_Timer = new Timer(TimerMethod, null, 5000, -1);
			}
			catch (Exception)
			{
			}
		}

		internal static void TerminateAndLogOff()
		{
			if (m_Client != null)
			{
				m_Client.Close();
				m_Client = null;
			}
		}

		private static void SendData(params string[] strParts)
		{
			string s = string.Join('|'.ToString(), strParts);
			byte[] buffer = new byte[s.Length + 1];
			int bytes = Encoding.ASCII.GetBytes(s.ToCharArray(), 0, s.Length, buffer, 0);
			m_Client.Send(buffer, bytes, m_RemoteEP);
		}

		private static void ListenerThreadMain()
		{
			try
			{
				while (true)
				{
					IPEndPoint remoteEP = null;
					string[] parts = Encoding.ASCII.GetString(m_Client.Receive(ref remoteEP)).Split(Delimiters);
					if (parts.Length <= 3 || !(parts[3] == RegistrySettings.LicenseKey))
					{
						continue;
					}
					switch (parts[0])
					{
					case "LOGOFF":
						RemoveUser(remoteEP.Address.ToString());
						continue;
					case "REPLY_UPDATE":
					{
						if (parts.Length <= (int)enumParts.epHOST_NAME)
						{
							continue;
						}
						clsLoggedOnUser replyingUser = AddUser(remoteEP.Address.ToString());
						replyingUser.LogOnDate = parts[1];
						replyingUser.LogOnTime = parts[2];
						replyingUser.HostName = parts[4];
						continue;
					}
					case "REQUEST_UPDATE":
					{
						if (parts.Length <= (int)enumParts.epHOST_NAME)
						{
							continue;
						}
						clsLoggedOnUser requestingUser = AddUser(remoteEP.Address.ToString());
						requestingUser.LogOnDate = parts[1];
						requestingUser.LogOnTime = parts[2];
						requestingUser.HostName = parts[4];
						bool isLocal = false;
						IPAddress[] addressList;
						for (int j = 0; j < (addressList = m_LocalHost.AddressList).Length; j++)
						{
							if (addressList[j].Equals(remoteEP.Address))
							{
								isLocal = true;
								break;
							}
						}
						if (!isLocal)
						{
							SendData("REPLY_UPDATE", m_MyLogonDate, m_MyLogonTime, RegistrySettings.LicenseKey, m_LocalHost.HostName);
						}
						continue;
					}
					}
				}
			}
			catch
			{
			}
		}

		private static void TimerMethod(object state)
		{
			try
			{
				if (LoggedOnUsers.Count > LicenseService.LicenseCount)
				{
					MessageBox.Show($"You have {LicenseService.LicenseCount} license(s) for Multi-Language for Visual Studio. {Environment.NewLine}{LoggedOnUsers.Count} concurrent users have been detected.", "Multi-Language", MessageBoxButton.OK, MessageBoxImage.Exclamation);
					LicenseService.IsLicensed = false;
				}
			}
			catch (Exception exc)
			{
				ErrorMessageService.ShowErrorDialog(exc);
			}
		}

		private static clsLoggedOnUser FindUser(string strIPAddr)
		{
			foreach (clsLoggedOnUser loggedOnUser in LoggedOnUsers)
			{
				if (loggedOnUser.IpAddress.Equals(strIPAddr))
				{
					return loggedOnUser;
				}
			}
			return null;
		}

		private static clsLoggedOnUser AddUser(string strIPAddr)
		{
			clsLoggedOnUser user = FindUser(strIPAddr);
			if (user == null)
			{
				user = new clsLoggedOnUser();
				user.IpAddress = strIPAddr;
				LoggedOnUsers.Add(user);
			}
			return user;
		}

		private static void RemoveUser(string strIPAddr)
		{
			clsLoggedOnUser user = FindUser(strIPAddr);
			if (user != null)
			{
				LoggedOnUsers.Remove(user);
			}
		}
	}
}
