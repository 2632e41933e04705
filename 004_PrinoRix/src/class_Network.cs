/*
 * Resolves the local host name and keeps the string form of its IPv4 addresses in ip_list, with
 * ip_count giving how many entries are filled.
 */
using System;

using System.Net;
using System.Net.Sockets;

namespace PrinoRix
{
	class class_Network
	{
		public String [] ip_list;
		public String host_name = "";
		public int ip_count = 0;

		public class_Network()
		{
			int list_count = 0;
			host_name = Dns.GetHostName();

			IPHostEntry ipentry = Dns.GetHostEntry(host_name);
			IPAddress[] _ipaddress = Dns.GetHostAddresses(host_name);

			list_count = _ipaddress.Length;
			if (list_count > 0)
			{
				// Sized for every address, IPv6 included, so slots from ip_count on stay null;
				// with no addresses at all ip_list stays null.
				ip_list = new String[list_count];

				for (int i = 0; i < list_count; i++)
				{
					if (_ipaddress[i].AddressFamily == AddressFamily.InterNetwork)
						ip_list[ip_count++] = _ipaddress[i].ToString();
				}
			}
		}
	}
}
