// Stand-in for the electronic-invoice viewer eFacturas.exe that LORVAVEX.EVRERA's ayudaF4x__CxC starts (button btnInvoiceView) with: login password CCB4 reference-number.
// It shows that it was started and with which arguments: it prints one line and appends the same line to
// eFacturas.log in its working folder, then exits (the caller waits for it).
using System;
using System.IO;

static class Program
{
    static int Main(string[] args)
    {
        string line = $"{DateTime.Now:s} eFacturas.exe started in {Environment.CurrentDirectory} with {args.Length} argument(s): {string.Join(" ", args)}";
        Console.WriteLine(line);
        File.AppendAllText("eFacturas.log", line + Environment.NewLine);
        return 0;
    }
}
