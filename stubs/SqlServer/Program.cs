// Stands in for SQL Server (a server that can't be had here): a small program that speaks TDS on
// 127.0.0.1, answers SQL Browser requests for its instance name on UDP 1434, and keeps every
// database in one SQLite file at the path its CREATE DATABASE names.
// Start: dotnet SqlServer.dll --port 14330 --data DIR --sa-password PWD [--instance MELRANEX] [--browser-port 1434]
using System.Net;
using System.Net.Sockets;

namespace SqlServerStandIn;

public static class Program
{
    public static int Main(string[] args)
    {
        int port = 1433, browserPort = 1434; string data = null, sa = null, instance = "MELRANEX";
        for (int i = 0; i < args.Length; i++)
        {
            string a = args[i].ToLowerInvariant(), v = i + 1 < args.Length ? args[i + 1] : null;
            switch (a)
            {
                case "--port": port = int.Parse(v); i++; break;
                case "--data": data = v; i++; break;
                case "--sa-password": sa = v; i++; break;
                case "--instance": instance = v; i++; break;
                case "--browser-port": browserPort = int.Parse(v); i++; break;
                default: Console.Error.WriteLine($"unknown argument {args[i]}"); return 2;
            }
        }
        if (data == null || sa == null)
        {
            Console.Error.WriteLine("usage: SqlServer --port P --data DIR --sa-password PWD [--instance NAME] [--browser-port 1434]");
            return 2;
        }
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance);
        SQLitePCL.Batteries_V2.Init();
        Server.Instance = instance; Server.Port = port;
        Server.Load(data, sa);
        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.Error.WriteLine($"[server] SQL Server stand-in {Server.Name} listening on 127.0.0.1:{port}, data in {Server.DataDir}");
        if (browserPort > 0) { Server.RegisterInstance(); new Thread(() => Server.RunBrowser(browserPort)) { IsBackground = true }.Start(); }
        while (true)
        {
            var client = listener.AcceptTcpClient();
            client.NoDelay = true;
            var conn = new TdsConnection(client);
            new Thread(conn.Run) { IsBackground = true }.Start();
        }
    }
}
