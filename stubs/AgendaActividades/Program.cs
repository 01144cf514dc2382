// Stand-in for the activity agenda AgendaActividades.exe that LORVAVEX.EVRERA's CTRL_TOOLHERRAMIENTAS.startNewAgenda starts from the program's folder with: user-id login.
// It shows that it was started and with which arguments: it prints one line and appends the same line to
// AgendaActividades.log in its working folder, then exits (the caller waits for it).
using System;
using System.IO;

static class Program
{
    static int Main(string[] args)
    {
        string line = $"{DateTime.Now:s} AgendaActividades.exe started in {Environment.CurrentDirectory} with {args.Length} argument(s): {string.Join(" ", args)}";
        Console.WriteLine(line);
        File.AppendAllText("AgendaActividades.log", line + Environment.NewLine);
        return 0;
    }
}
