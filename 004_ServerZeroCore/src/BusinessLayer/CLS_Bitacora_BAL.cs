/*
 * Keeps an execution log as one text file per day, with one pipe-separated line per record. Save
 * appends a record to the file named for the day it is written. GetBitacora reads records back for
 * one day or for a range of days. Another GetBitacora overload groups those records under the
 * scheduled runs they belong to. Writing and reading share BitacoraPath and the same file-name
 * pattern, so a file written by Save is found by a read for that day.
 */
using ServerZeroCore.EntityObjects;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace ServerZeroCore.BusinessLayer
{
	public class CLS_Bitacora_BAL
	{
		#region PROPERTIES...
		/// <summary>
		/// The log folder sits under the application's base directory. The setter is private, so no
		/// code outside this class can point it elsewhere.
		/// </summary>
		public static string BitacoraPath { get; private set; } = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BITACORA");
		#endregion

		#region METHODS...
		/// <summary>
		/// Every field, including the last, is followed by '|', so a full line splits into 14 parts
		/// with an empty final part. Newlines and '|' inside Message or Description are written as
		/// ' ' and '/' (OneLine), so they cannot shift the fields of that line when it is read back.
		/// </summary>
		public static void Save(CLS_Bitacora_Info BitacoraInfo)
        {
			try
			{
				StringBuilder log = new StringBuilder();
				log.AppendFormat("{0}|", BitacoraInfo.ScheduledTaskKey);
				log.AppendFormat("{0}|", BitacoraInfo.TaskKey);
				log.AppendFormat("{0}|", BitacoraInfo.TaskType);
				log.AppendFormat("{0}|", OneLine(BitacoraInfo.Description));
				log.AppendFormat("{0}|", BitacoraInfo.Periodicity);
				log.AppendFormat("{0}|", BitacoraInfo.ExecutionDate.ToString("yyyy-MM-dd HH:mm:ss"));
				log.AppendFormat("{0}|", BitacoraInfo.Status);
				log.AppendFormat("{0}|", BitacoraInfo.Success);
				log.AppendFormat("{0}|", BitacoraInfo.ExecutingMode);
				log.AppendFormat("{0}|", OneLine(BitacoraInfo.Message));
				log.AppendFormat("{0}|", BitacoraInfo.ExecutionKey);
				log.AppendFormat("{0}|", BitacoraInfo.AttemptNumber);
				log.AppendFormat("{0}|", BitacoraInfo.StatusId);

				if (string.IsNullOrWhiteSpace(BitacoraPath))
                {
					throw new Exception("No se recibió la ruta de la bitácora.");
				}

				if (!Directory.Exists(BitacoraPath))
                {
					Directory.CreateDirectory(BitacoraPath);
				}

				// The file name comes from DateTime.Now, not from ExecutionDate, so a record is
				// filed under the day it was saved. A line break is appended so that each record
				// takes one line, which is what ReadAllLines in GetBitacora expects.
				File.AppendAllText(Path.Combine(BitacoraPath, string.Format("{0}.log", DateTime.Now.ToString("yyyMMdd"))), string.Concat(log, Environment.NewLine));
			}
			catch (Exception ex)
			{
				// Only the message is carried into the new exception, prefixed with the method
				// name.
				throw new Exception(string.Format("Save: {0}", ex.Message));
			}
        }

		/// <summary>
		/// A null text becomes an empty field. A "\r\n" pair is replaced first so that it turns
		/// into one space instead of two.
		/// </summary>
		private static string OneLine(string text) => (text ?? string.Empty).Replace("\r\n", " ").Replace('\r', ' ').Replace('\n', ' ').Replace('|', '/');

		public List<CLS_Bitacora_Info> GetBitacora(DateTime date)
        {
			try
			{
				List<CLS_Bitacora_Info> listBitacoraInfo = new List<CLS_Bitacora_Info>();

				if (string.IsNullOrWhiteSpace(BitacoraPath))
				{
					throw new Exception("No se recibió la ruta de la bitácora.");
				}

				// This uses the same "yyyMMdd" pattern as Save, so a read for a given day opens
				// the file Save wrote that day. A day with no file yields an empty list.
				string BitacoraFile = Path.Combine(BitacoraPath, string.Format("{0}.log", date.ToString("yyyMMdd")));
				if (File.Exists(BitacoraFile))
				{
					string[] logs = File.ReadAllLines(BitacoraFile);

					foreach(string log in logs)
					{
						string[] infos = log.Split('|');

						CLS_Bitacora_Info bitacoraInfo = new CLS_Bitacora_Info();
						// Field i is set only when at least i + 2 parts exist, meaning the '|'
						// that ends that field was written. For example, a cut-off line "A|B|"
						// splits into 3 parts, so only ScheduledTaskKey and TaskKey are filled. A
						// blank line still adds an empty record.
						if(infos.Length > 1) { bitacoraInfo.ScheduledTaskKey = infos[0]; }
						if (infos.Length > 2) { bitacoraInfo.TaskKey = infos[1]; }
						if (infos.Length > 3) { bitacoraInfo.TaskType = infos[2]; }
						if (infos.Length > 4) { bitacoraInfo.Description = infos[3]; }
						if (infos.Length > 5) { bitacoraInfo.Periodicity = infos[4]; }
						// A value that will not parse here, or in the boolean and integer
						// conversions below, throws and ends the whole read through the catch
						// block.
						if (infos.Length > 6) { bitacoraInfo.ExecutionDate = Convert.ToDateTime(infos[5]); }
						if (infos.Length > 7) { bitacoraInfo.Status = infos[6]; }
						if (infos.Length > 8) { bitacoraInfo.Success = Convert.ToBoolean(infos[7]); }
						if (infos.Length > 9) { bitacoraInfo.ExecutingMode = infos[8]; }
						if (infos.Length > 10) { bitacoraInfo.Message = infos[9]; }
						if (infos.Length > 11) { bitacoraInfo.ExecutionKey = infos[10]; }
						if (infos.Length > 12) { bitacoraInfo.AttemptNumber = Convert.ToInt32(infos[11]); }
						if (infos.Length > 13) { bitacoraInfo.StatusId = Convert.ToInt32(infos[12]); }

						listBitacoraInfo.Add(bitacoraInfo);
					}
				}

				return listBitacoraInfo;
			}
			catch (Exception ex)
			{
				throw new Exception(string.Format("GetBitacora: {0}", ex.Message));
			}
		}

		public List<CLS_Bitacora_Info> GetBitacora(DateTime StartDate, DateTime EndDate)
		{
			try
			{
				List<CLS_Bitacora_Info> listBitacoraInfo = new List<CLS_Bitacora_Info>();

				// A start day later than the end day returns an empty list and reads no files.
				if (StartDate.Date > EndDate.Date)
                {
					return listBitacoraInfo;
				}

				// Only the date parts are compared, and both ends are included. A range covering
				// three calendar days reads three daily files in order.
				for (DateTime date = StartDate.Date; date <= EndDate.Date; date = date.AddDays(1))
                {
					listBitacoraInfo.AddRange(GetBitacora(date));
				}

				return listBitacoraInfo;
			}
			catch (Exception ex)
			{
				throw new Exception(string.Format("GetBitacora: {0}", ex.Message));
			}
		}

		/// <summary>
		/// Records with no PROGRAMADO parent and no REMOTO mode are left out of the result.
		/// </summary>
		public List<CLS_Bitacora_Info> GetBitacora(List<CLS_Bitacora_Info> ListBitacoraInfo)
        {
			try
			{
				List<CLS_Bitacora_Info> bitacoraInfo = new List<CLS_Bitacora_Info>();

				/// todas las tareas programadas
				var listTaskProgrammed = ListBitacoraInfo.FindAll(x => !string.IsNullOrWhiteSpace(x.ExecutingMode) && x.ExecutingMode.Trim().Equals("PROGRAMADO", StringComparison.OrdinalIgnoreCase));
				// Each PROGRAMADO record gets fresh child lists and is returned as a top-level
				// entry. CONDICIONAL, REINTENTO and LISTA_DE_TAREAS records are attached to it
				// when they share its ExecutionKey.
				foreach (var Programado in listTaskProgrammed)
                {
					Programado.Condicional = new List<CLS_Bitacora_Info>();
					Programado.Reintentos = new List<CLS_Bitacora_Info>();
					Programado.Tareas = new List<CLS_Bitacora_Info>();

					if (Programado != null)
					{
						var condicionales = ListBitacoraInfo.FindAll(x => x.ExecutionKey == Programado.ExecutionKey && !string.IsNullOrWhiteSpace(x.ExecutingMode) && x.ExecutingMode.Trim().Equals("CONDICIONAL", StringComparison.OrdinalIgnoreCase));
						if (condicionales != null && condicionales.Count > 0)
						{
							Programado.Condicional.AddRange(condicionales);
						}

						var reintentos = ListBitacoraInfo.FindAll(x => x.ExecutionKey == Programado.ExecutionKey && !string.IsNullOrWhiteSpace(x.ExecutingMode) && x.ExecutingMode.Trim().Equals("REINTENTO", StringComparison.OrdinalIgnoreCase));
						if (reintentos != null && reintentos.Count > 0)
						{
							Programado.Reintentos.AddRange(reintentos);
						}

						var tareas = ListBitacoraInfo.FindAll(x => x.ExecutionKey == Programado.ExecutionKey && !string.IsNullOrWhiteSpace(x.ExecutingMode) && x.ExecutingMode.Trim().Equals("LISTA_DE_TAREAS", StringComparison.OrdinalIgnoreCase));
						if (tareas != null && tareas.Count > 0)
						{
							Programado.Tareas.AddRange(tareas);
						}

						bitacoraInfo.Add(Programado);
					}

					// The PROGRAMADO record is removed from the list that was passed in, so the
					// caller's list is changed. The loop runs over the FindAll copy, so removing
					// items here does not disturb it.
					ListBitacoraInfo.Remove(Programado);
				}

				var listaRemotos = ListBitacoraInfo.FindAll(x => !string.IsNullOrWhiteSpace(x.ExecutingMode) && x.ExecutingMode.Trim().Equals("REMOTO", StringComparison.OrdinalIgnoreCase));
                if (listaRemotos != null && listaRemotos.Count > 0)
                {
					bitacoraInfo.AddRange(listaRemotos);
				}

				// The result is sorted newest first. Any child lists stay in the order they were
				// found.
				bitacoraInfo = bitacoraInfo.OrderByDescending(x => x.ExecutionDate).ToList();

				return bitacoraInfo;
			}
			catch (Exception ex)
			{
				throw new Exception(string.Format("GetBitacora: {0}", ex.Message));
			}
		}
        #endregion
    }
}
