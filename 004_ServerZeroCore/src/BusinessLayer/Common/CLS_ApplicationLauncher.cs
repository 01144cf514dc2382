using System;
using System.Diagnostics;
using System.IO;

namespace ServerZeroCore.BusinessLayer.Common
{
    /// <summary>
    /// Starts the program of a 'run application' task; shared by ServerZeroTray and ServerZero.exe EXEC.
    /// </summary>
    public static class CLS_ApplicationLauncher
    {
        public static Process Start(string ApplicationPath, string Params)
        {
            if (string.IsNullOrWhiteSpace(ApplicationPath) || !File.Exists(ApplicationPath))
                throw new Exception($"No se encontró la aplicación \"{ApplicationPath}\".");

            return Process.Start(new ProcessStartInfo(ApplicationPath, Params ?? string.Empty)
            {
                UseShellExecute = false,
                WorkingDirectory = Path.GetDirectoryName(Path.GetFullPath(ApplicationPath))
            });
        }
    }
}
