// Stands in for SQL Server: listens for TDS clients and builds the database from the schema scripts on first start.
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn;

static class Program
{
    static int Main(string[] args)
    {
        int port = 14330;
        string dataDir = "run/db", schemaDir = "src/Database";
        for (int i = 0; i + 1 < args.Length; i += 2)
        {
            if (args[i] == "--port") port = int.Parse(args[i + 1]);
            else if (args[i] == "--data") dataDir = args[i + 1];
            else if (args[i] == "--schema") schemaDir = args[i + 1];
        }
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
        Directory.CreateDirectory(dataDir);
        bool fresh = !File.Exists(Path.Combine(dataDir, "WELNONO.db"));
        var engine = new Engine(dataDir);
        if (fresh) LoadSchema(engine, schemaDir);

        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine("READY " + port);
        while (true)
        {
            var client = listener.AcceptTcpClient();
            client.NoDelay = true;
            new Thread(() => new TdsConnection(client, engine).Run()) { IsBackground = true }.Start();
        }
    }

    /// <summary>Runs every *.sql of the schema folder in name order, batch by batch (batches end at a line that is just GO).</summary>
    static void LoadSchema(Engine engine, string schemaDir)
    {
        var client = new Client();
        foreach (var file in Directory.GetFiles(schemaDir, "*.sql").OrderBy(f => Path.GetFileName(f), StringComparer.Ordinal))
        {
            var batches = Regex.Split(File.ReadAllText(file), @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase);
            for (int i = 0; i < batches.Length; i++)
                foreach (var o in engine.RunBatch(client, batches[i]).Where(o => o.Error != null))
                    Console.Error.WriteLine("schema " + Path.GetFileName(file) + ", batch " + (i + 1) + ": " + o.Error);
        }
        engine.Reset(client);
    }
}
