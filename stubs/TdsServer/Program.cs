// Stand-in for SQL Server, used only on this machine for running and testing the project.
// A small TDS 7.x server on 127.0.0.1 that hands the clients' SQL to one SQLite database.
// This file: command line, database creation, listener and the per-connection protocol loop.
using System.Net;
using System.Net.Sockets;
using System.Text;

/// <summary>
/// Serves TDS on the loopback address only, building the SQLite database from the schema and
/// optional seed scripts just when the file does not exist yet, and accepts any login without
/// checking user name or password, unlike SQL Server.
/// </summary>
static class Program
{
    public static readonly bool Trace = Environment.GetEnvironmentVariable("TDS_TRACE") == "1";

    static int Main(string[] args)
    {
        var opt = new Dictionary<string, string>();
        for (int i = 0; i + 1 < args.Length; i += 2) opt[args[i].TrimStart('-')] = args[i + 1];
        if (!opt.ContainsKey("db") || !opt.ContainsKey("schema"))
        {
            Console.Error.WriteLine("usage: dotnet TdsServer.dll --port 1433 --db <file.sqlite> --schema <schema.sql> [--seed <seed.sql>]");
            return 2;
        }
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
        int port = opt.TryGetValue("port", out var p) ? int.Parse(p) : 1433;
        string db = Path.GetFullPath(opt["db"]);

        if (!File.Exists(db))
        {
            using var engine = new Engine(db);
            engine.RunScript(File.ReadAllText(opt["schema"]));
            if (opt.TryGetValue("seed", out var seed)) engine.RunScript(File.ReadAllText(seed));
        }

        var listener = new TcpListener(IPAddress.Loopback, port);
        listener.Start();
        Console.WriteLine($"listening on 127.0.0.1:{port}");
        while (true)
        {
            var client = listener.AcceptTcpClient();
            new Thread(() => new Session(client, db).Run()) { IsBackground = true }.Start();
        }
    }
}

// One client connection: reads TDS messages and answers them.
class Session
{
    readonly TcpClient client;
    readonly NetworkStream stream;
    readonly string dbPath;
    Engine engine;
    int packetSize = 4096;

    public Session(TcpClient client, string dbPath)
    {
        this.client = client;
        stream = client.GetStream();
        this.dbPath = dbPath;
    }

    public void Run()
    {
        try
        {
            while (true)
            {
                var (type, data) = ReadMessage();
                if (data == null) break;
                switch (type)
                {
                    case 0x12: PreLogin(); break;
                    case 0x10: Login(data); break;
                    case 0x01: Batch(data); break;
                    case 0x03: Rpc(data); break;
                    case 0x06: { var w = new TdsWriter(); w.Done(0xFD, 0x20, 0, 0); w.Send(stream, packetSize); break; }
                    case 0x0E: Console.Error.WriteLine("transaction manager request ignored (no transactions here)"); goto default;
                    default: { var w = new TdsWriter(); w.Done(0xFD, 0, 0, 0); w.Send(stream, packetSize); break; }
                }
            }
        }
        catch (Exception e) when (e is IOException or SocketException or ObjectDisposedException) { }
        catch (Exception e) { Console.Error.WriteLine("connection failed: " + (Program.Trace ? e.ToString() : e.Message)); }
        finally
        {
            engine?.Dispose();
            client.Close();
        }
    }

    // Reads packets up to the one with the end-of-message bit; null at end of stream.
    (byte type, byte[] data) ReadMessage()
    {
        var body = new MemoryStream();
        var header = new byte[8];
        while (true)
        {
            if (!ReadExactly(header)) return (0, null);
            int length = header[2] << 8 | header[3];
            var part = new byte[Math.Max(0, length - 8)];
            if (!ReadExactly(part)) return (0, null);
            body.Write(part);
            if ((header[1] & 0x01) != 0) return (header[0], body.ToArray());
        }
    }

    bool ReadExactly(byte[] buffer)
    {
        try { stream.ReadExactly(buffer); return true; }
        catch (EndOfStreamException) { return false; }
    }

    void PreLogin()
    {
        // Options: VERSION (6 bytes), ENCRYPTION = NOT_SUP, INSTOPT = 0, MARS = off.
        byte[] head = { 0x00, 0, 21, 0, 6, 0x01, 0, 27, 0, 1, 0x02, 0, 28, 0, 1, 0x04, 0, 29, 0, 1, 0xFF };
        // ENCRYPTION is always NOT_SUP, so unlike SQL Server no TLS is offered and a client that
        // demands encryption cannot connect.
        byte[] data = { 11, 0, 0x08, 0x34, 0, 0, 0x02, 0x00, 0x00 };
        var w = new TdsWriter();
        w.Bytes(head);
        w.Bytes(data);
        w.Send(stream, packetSize);
    }

    void Login(byte[] d)
    {
        uint version = BitConverter.ToUInt32(d, 4);
        int requested = BitConverter.ToInt32(d, 8);
        string Field(int at) => Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, at), BitConverter.ToUInt16(d, at + 2) * 2);
        string database = Field(68);
        if (database == "") database = "master";
        if (version > 0x74000004 || version < 0x72000000) version = 0x74000004;
        packetSize = requested is >= 512 and <= 32767 ? requested : 4096;
        if (Program.Trace) Console.Error.WriteLine($"login user='{Field(40)}' db='{database}' sspi={BitConverter.ToUInt16(d, 80)} packet={packetSize}");

        // Every session opens the same SQLite file whatever database the login named; the name is
        // only echoed in the ENVCHANGE, unlike SQL Server, where it selects a database.
        engine = new Engine(dbPath);
        var w = new TdsWriter();
        w.EnvChange(1, database, "master");
        w.Token(0xE3, () => { w.U8(7); w.U8(5); w.Bytes(TdsWriter.Collation); w.U8(0); });
        w.Token(0xAD, () =>
        {
            w.U8(1);
            w.U8((int)(version >> 24)); w.U8((int)(version >> 16)); w.U8((int)(version >> 8)); w.U8((int)version);
            w.BVarChar("Microsoft SQL Server");
            w.U8(11); w.U8(0); w.U8(0x08); w.U8(0x34);
        });
        w.EnvChange(4, packetSize.ToString(), "4096");
        w.Done(0xFD, 0, 0, 0);
        w.Send(stream, packetSize);
    }

    void Batch(byte[] data)
    {
        var r = new TdsReader(data);
        r.SkipAllHeaders();
        string sql = r.Str((data.Length - r.Pos) / 2);
        if (Program.Trace) Console.Error.WriteLine("batch: " + sql);
        var w = new TdsWriter();
        engine.Execute(sql, new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase), w, inProc: false);
        w.Finish();
        w.Send(stream, packetSize);
    }

    void Rpc(byte[] data)
    {
        var r = new TdsReader(data);
        r.SkipAllHeaders();
        var w = new TdsWriter();
        while (r.More)
        {
            int nameLength = r.U16();
            string proc = nameLength == 0xFFFF ? (r.U16() == 10 ? "sp_executesql" : "proc id") : r.Str(nameLength);
            r.U16(); // option flags
            var args = new List<(string name, object value)>();
            try
            {
                while (r.More && r.Peek() is not (0x80 or 0xFE or 0xFF))
                {
                    string name = r.Str(r.U8());
                    r.U8(); // status flags
                    args.Add((name, r.Value()));
                }
            }
            catch (Exception e) when (e is NotSupportedException or ArgumentException)
            {
                Console.Error.WriteLine($"error 50000: {e.Message} -- in: {proc}");
                w.Error(50000, e.Message);
                w.Done(0xFE, 0x02, 0, 0);
                break; // the rest of the request cannot be read
            }
            if (r.More) r.U8(); // batch separator
            bool ok;
            if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) && args.Count > 0)
            {
                var pars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
                foreach (var (name, value) in args.Skip(2)) pars[name] = value;
                string stmt = Convert.ToString(args[0].value);
                if (Program.Trace) Console.Error.WriteLine($"rpc: {stmt} [{string.Join(", ", pars.Select(kv => kv.Key + "=" + kv.Value))}]");
                ok = engine.Execute(stmt, pars, w, inProc: true);
            }
            else
            {
                // Only sp_executesql runs; any other procedure, including one called by id, fails
                // with error 2812 where SQL Server would run it.
                Console.Error.WriteLine("unsupported procedure: " + proc);
                w.Error(2812, $"Could not find stored procedure '{proc}'.");
                ok = false;
            }
            w.Done(0xFE, (ok ? 0 : 0x02) | (r.More ? 0x01 : 0), 0, 0);
        }
        w.Send(stream, packetSize);
    }
}
