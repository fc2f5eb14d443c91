// Stand-in for Microsoft SQL Server, which this machine can't have: it listens for TDS (the protocol of
// System.Data.SqlClient) and hands each call on to MariaDB with the login's user, password and database.
// Start: mono SqlServer.exe [--listen address:port] [--mariadb address:port]
// (defaults 127.0.0.1:1433 and the MariaDB of this machine on 127.0.0.1:3306).
using System;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SqlServerStandIn
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            IPEndPoint listen = EndPoint(Option(args, "--listen", "127.0.0.1:1433"));
            IPEndPoint mariaDb = EndPoint(Option(args, "--mariadb", "127.0.0.1:3306"));
            TcpListener listener = new TcpListener(listen);
            listener.Start();
            Console.WriteLine("SQL Server stand-in on {0}, handing on to MariaDB on {1}", listen, mariaDb);
            while (true)
            {
                TdsSession session = new TdsSession(listener.AcceptTcpClient(), mariaDb);
                new Thread(session.Run) { IsBackground = true }.Start();
            }
        }

        private static string Option(string[] args, string name, string defaultValue)
        {
            int index = Array.IndexOf(args, name);
            return index >= 0 && index + 1 < args.Length ? args[index + 1] : defaultValue;
        }

        private static IPEndPoint EndPoint(string value)
        {
            int colon = value.LastIndexOf(':');
            return new IPEndPoint(IPAddress.Parse(value.Substring(0, colon)), int.Parse(value.Substring(colon + 1)));
        }
    }
}
