using Microsoft.VisualStudio.Shell;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using MultiLang;
using MultiLangBase;


namespace MultiLangServices
{
    public class UDPService
    {
        private static UdpClient m_Client;
        private static int m_Port;
        private static string m_MyLogonDate;
        private static string m_MyLogonTime;
        private static System.Windows.Forms.Timer m_Timer;
        private static string m_szHostName;

        private static System.Net.IPAddress m_GroupAddress;
        private static IPHostEntry m_LocalHost;
        private static IPEndPoint m_RemoteEP;

        public static List<clsLoggedOnUser> LoggedOnUsers;

        private static char[] Delimiters = new char[1] { '|' };

        private const Char aclPDU_PARAM_SEPARATOR = '|';

        private const String aclPDU_COMMAND_REQUEST_LOGOFF = "LOGOFF";
        private const String aclPDU_COMMAND_REQUEST_UPDATE = "REQUEST_UPDATE";
        private const String aclPDU_COMMAND_REPLY_UPDATE = "REPLY_UPDATE";

        private enum enumParts
        {
            epCOMMAND,
            epLOGON_DATE,
            epLOGON_TIME,
            epLICENSE_KEY,
            epHOST_NAME
        }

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
                    // create a client object and join the MultiCast group
                    m_Client = new UdpClient(Port);
                 
                    m_GroupAddress = IPAddress.Parse("224.0.0.1");
                    m_Client.JoinMulticastGroup(m_GroupAddress);
                    m_RemoteEP = new System.Net.IPEndPoint(m_GroupAddress, m_Port);
                    // create a separate thread that listens for other users                

                    Thread pThread = new Thread(ListenerThreadMain);
                    pThread.Start();
                }
                // send a login data update to the group
                String[] strPart = { aclPDU_COMMAND_REQUEST_UPDATE, m_MyLogonDate, m_MyLogonTime,
                        RegistrySettings.LicenseKey, m_LocalHost.HostName };
                SendData(strPart);

                // create and start a timer that checks for number of users and compare with number of licensed users
                m_Timer = new System.Windows.Forms.Timer();
                m_Timer.Interval = 5000;                                    // check every 5 seconds
                m_Timer.Tick += M_Timer_Tick;
                m_Timer.Start();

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
        } // TerminateAndLogOff


        /// <summary>
        /// This function composes the logic data structures and sends the packet via UDP to the sepcified remote host
        /// using the port number named in the constructor.
        /// Five parts with all relevant information are sent via the datagram packet. The number of parts is kept to a minimum
        /// to reduce the network load.
        /// </summary>
        /// <param name="strParts">An array of strings that contain the various data parts.</param>
        private static void SendData(params String[] strParts)
        {
            String strToBeSent;

            strToBeSent = String.Join(aclPDU_PARAM_SEPARATOR.ToString(), strParts);
            byte[] pSend = new byte[strToBeSent.Length + 1];
            char[] strP = strToBeSent.ToCharArray();

            int nLength = System.Text.Encoding.ASCII.GetBytes(strP, 0, strToBeSent.Length, pSend, 0);

            m_Client.Send(pSend, nLength, m_RemoteEP);

        } // SendData

        private static void ListenerThreadMain()
        {
            try
            {
                Encoding pASCII = Encoding.ASCII;

                while (true)
                {
                    IPEndPoint pEP = null;
                    byte[] pReceive = m_Client.Receive(ref pEP);

                    string strData = pASCII.GetString(pReceive);
                    String[] strPart = strData.Split(Delimiters);

                    if (strPart.Length > 3)
                    {
                        // check license key

                        if (strPart[(int)enumParts.epLICENSE_KEY] == RegistrySettings.LicenseKey)
                        {
                            switch (strPart[(int)enumParts.epCOMMAND])
                            {
                                case aclPDU_COMMAND_REQUEST_LOGOFF:
                                    // remove from list of computers
                                    RemoveUser(pEP.Address.ToString());
                                    break;

                                case aclPDU_COMMAND_REPLY_UPDATE:
                                    if (strPart.Length <= (int)enumParts.epHOST_NAME)
                                    {
                                        break;
                                    }

                                    // add the new information
                                    clsLoggedOnUser pE = AddUser(pEP.Address.ToString());
                                    pE.LogOnDate = strPart[(int)enumParts.epLOGON_DATE];
                                    pE.LogOnTime = strPart[(int)enumParts.epLOGON_TIME];
                                    pE.HostName = strPart[(int)enumParts.epHOST_NAME];

                                    break;

                                case aclPDU_COMMAND_REQUEST_UPDATE:
                                    // somebody in the group has just joined, so send the current login entry then
                                    if (strPart.Length <= (int)enumParts.epHOST_NAME)
                                    {
                                        break;
                                    }

                                    // store the new users information
                                    clsLoggedOnUser pF = AddUser(pEP.Address.ToString());
                                    pF.LogOnDate = strPart[(int)enumParts.epLOGON_DATE];
                                    pF.LogOnTime = strPart[(int)enumParts.epLOGON_TIME];
                                    pF.HostName = strPart[(int)enumParts.epHOST_NAME];

                                    // check if request came from myself
                                    bool bIsMyself = false;
                                    foreach (IPAddress pAddress in m_LocalHost.AddressList)
                                    {
                                        if (pAddress.Equals(pEP.Address))
                                        {
                                            bIsMyself = true;
                                            break;
                                        }
                                    }

                                    // send response if not myself
                                    if (!bIsMyself)
                                    {
                                        String[] strMyPart = { aclPDU_COMMAND_REPLY_UPDATE,
                                        m_MyLogonDate,
                                        m_MyLogonTime,
                                        RegistrySettings.LicenseKey,
                                        m_LocalHost.HostName };
                                        SendData(strMyPart);
                                    }
                                    break;

                                default:
                                    // just ignore
                                    break;
                            }
                        }
                    }
                }

            }
            catch
            {
                // Do nothing. This is just a backgroud thread
            }
        } // ListenerThreadMain

        private static async void M_Timer_Tick(object sender, EventArgs e)
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            Exception capturedException = null;
            try
            {
                if (LoggedOnUsers.Count > LicenseService.LicenseCount)
                {
                    System.Windows.MessageBox.Show(String.Format(ml.ml_string(254, "You have {0} license(s) for Multi-Language for Visual Studio. \r\n{1} concurrent users have been detected."), LicenseService.LicenseCount, LoggedOnUsers.Count),
                    "Multi-Language", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Warning);
                    LicenseService.IsLicensed = false;
                }
            }
            catch (Exception exc)
            {
                capturedException = exc;
            }
            if (capturedException != null)
            {
                await ErrorMessageService.ShowErrorDialogAsync(capturedException, "Unhandled error");
            }
        }

        /// <summary>
        /// Searches for an IP entry in the list.
        /// </summary>
        /// <param name="strIPAddr"></param>
        /// <returns>clsLoggedOnUser object or null</returns>
        private static clsLoggedOnUser FindUser(String strIPAddr)
        {
            foreach (clsLoggedOnUser pEntry in LoggedOnUsers)
            {
                if (pEntry.IpAddress.Equals(strIPAddr))
                {
                    return pEntry;
                }
            }
            return null;
        } // FindUser


        /// <summary>
        /// Adds a user with the given IP address to the list, if it is not yet there.
        /// </summary>
        /// <param name="strIPAddr"></param>
        /// <returns>The user entry.</returns>
        private static clsLoggedOnUser AddUser(String strIPAddr)
        {
            clsLoggedOnUser pEntry = FindUser(strIPAddr);
            if (pEntry == null)
            {
                pEntry = new clsLoggedOnUser();
                pEntry.IpAddress = strIPAddr;
                LoggedOnUsers.Add(pEntry);
            }
            return pEntry;
        } // AddUser

        /// <summary>
        /// <para>Removes a user from the list.</para>
        /// </summary>
        /// <param name="strIPAddr">The IP address to be removed.</param>
        private static void RemoveUser(String strIPAddr)
        {
            clsLoggedOnUser pEntry = FindUser(strIPAddr);
            if (pEntry != null)
            {
                LoggedOnUsers.Remove(pEntry);
            }
        }

    } // UDPService
} // namespace
