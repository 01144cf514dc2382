/*
 * Application records are kept as one JSON file per Id under CONFIG/NASAAPPS in the process base
 * directory, and each Id may have a companion .txt file that lists its aliases one per line. The
 * load methods read every JSON file or the one for a given Id, and SaveApplication writes the JSON
 * and then appends the alias only when it is not already listed. Every per-Id path is built by
 * GetApplicationFilePath, which rejects Ids that resolve outside that directory. Outer failures
 * are rethrown as a plain Exception whose message is prefixed with the method name.
 */
using LORVAVEX.EVRERA.BusinessLayer;
using static LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient;
using ServerZeroCore.Global;
using System;
using System.Collections.Generic;
using System.Linq;

namespace ServerZeroCore.BusinessLayer
{
    public class CLS_LorvavexApplication_BAL
    {
        /// <summary>
        /// A missing directory yields an empty list, not null, and a file that fails to read or
        /// deserialize is skipped without error. The list follows Directory.GetFiles order, which
        /// is not guaranteed to be sorted.
        /// </summary>
        public static List<Client_Info> LoadLorvavexApplications()
        {
            try
            {
                List<Client_Info> list = new List<Client_Info>();

                string directoryPath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CONFIG", "NASAAPPS");

                if (System.IO.Directory.Exists(directoryPath))
                {
                    string[] filePaths = System.IO.Directory.GetFiles(directoryPath, "*.json");

                    foreach (string filePath in filePaths)
                    {
                        try
                        {
                            string jsonText = Funciones.FileReadAllText(filePath, 10000d);

                            Client_Info info = CLS_Json.DeserializeObject(jsonText, typeof(Client_Info)) as Client_Info;
                            if (info != null)
                            {
                                list.Add(info);
                            }
                        }
                        catch
                        { }
                    }
                }

                return list;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("LoadLorvavexApplications: {0}", ex.Message));
            }
        }



        /// <summary>
        /// Returns null when the alias file does not exist. Only the current platform's newline
        /// sequence splits entries, and empty lines are dropped.
        /// </summary>
        public static string[] LoadLorvavexApplicationsAlias(string Id)
        {
            try
            {
                string directoryPath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CONFIG", "NASAAPPS");
                string filePath = GetApplicationFilePath(directoryPath, Id, "txt");
                if (System.IO.File.Exists(filePath))
                {
                    string aliasContent = Funciones.FileReadAllText(filePath, 10000d);
                    return aliasContent.Split(new[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("LoadLorvavexApplicationsAlias: {0}", ex.Message));
            }
        }




        public static Client_Info GetLorvavexApplication(string Id)
        {
            try
            {
                // A blank Id returns null before any path is built, so it never reaches the
                // directory check.
                if (string.IsNullOrWhiteSpace(Id)) { return null; }

                string directoryPath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CONFIG", "NASAAPPS");
                string filePath = GetApplicationFilePath(directoryPath, Id, "json");
                if (System.IO.File.Exists(filePath))
                {
                    try
                    {
                        string jsonText = Funciones.FileReadAllText(filePath, 10000d);

                        // A read or deserialize failure falls through to the null return, so the
                        // caller cannot tell a corrupt file from a missing one.
                        Client_Info info = CLS_Json.DeserializeObject(jsonText, typeof(Client_Info)) as Client_Info;
                        if (info != null)
                        {
                            return info;
                        }
                    }
                    catch
                    { }
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetLorvavexApplication: {0}", ex.Message));
            }
        }




        /// <summary>
        /// The JSON is always overwritten. IsNew is true only when no file for this Id existed
        /// before the write. A null ClientInfo surfaces as the wrapped exception.
        /// </summary>
        public static void SaveApplication(Client_Info ClientInfo, out bool IsNew)
        {
            try
            {
                string directoryPath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CONFIG", "NASAAPPS");

                if (!System.IO.Directory.Exists(directoryPath))
                {
                    System.IO.Directory.CreateDirectory(directoryPath);
                }


                string filePath = GetApplicationFilePath(directoryPath, ClientInfo.Id, "json");

                IsNew = !System.IO.File.Exists(filePath);


                Funciones.FileWriteAllText(filePath, CLS_Json.SerializeObject(ClientInfo), 10000d);


                if (!string.IsNullOrWhiteSpace(ClientInfo.Alias))
                {
                    // The alias is checked after the JSON write, so returning early here still
                    // leaves the record saved.
                    string[] aliasContent = LoadLorvavexApplicationsAlias(ClientInfo.Id);
                    if (aliasContent != null && aliasContent.Length > 0)
                    {
                        // Matching trims both sides and ignores case, so an existing line "Ops "
                        // counts as a match for a new alias "ops" and nothing is appended.
                        aliasContent = aliasContent.Where(x => x.Trim().Equals(ClientInfo.Alias.Trim(), StringComparison.OrdinalIgnoreCase)).ToArray();
                        if (aliasContent != null && aliasContent.Length > 0)
                        {
                            return;
                        }
                    }

                    filePath = GetApplicationFilePath(directoryPath, ClientInfo.Id, "txt");
                    // The trailing newline keeps each alias on its own line for the Split in
                    // LoadLorvavexApplicationsAlias.
                    Funciones.FileAppendAllText(filePath, ClientInfo.Alias + Environment.NewLine, 10000d);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SaveApplication: {0}", ex.Message));
            }
        }

        private static string GetApplicationFilePath(string directoryPath, string Id, string extension)
        {
            // The base path gets exactly one trailing separator, so a sibling folder such as
            // NASAAPPS2 cannot pass the prefix test. For example, Id "../x" resolves to
            // CONFIG/x.json, which lacks the NASAAPPS prefix, so an ArgumentException is thrown.
            string basePath = System.IO.Path.GetFullPath(directoryPath).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) + System.IO.Path.DirectorySeparatorChar;
            string filePath = System.IO.Path.GetFullPath(System.IO.Path.Combine(directoryPath, string.Format("{0}.{1}", Id, extension)));
            if (!filePath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase))
            {
                throw new ArgumentException(string.Format("Invalid application identifier: {0}", Id));
            }
            return filePath;
        }
    }
}
