/*
 * File and process operations on the engine folder, used by the engine HTTP module. An upload may
 * only overwrite an existing file inside the folder, and it first stops running processes named
 * after that file. Backups zip the folder into a timestamped file under Backups, excluding log,
 * backup and output-cache subfolders. Processes are matched by name without extension.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Security.Principal;
using System.Threading.Tasks;
using LocalUpdate.Utility;

namespace LocalUpdate.Web.Services
{
	public class EngineService : IService
	{
		public const string HmiName = "SeldaVex";
		/// <summary>
		/// This is computed on every read, so a changed EngineFolder takes effect.
		/// </summary>
		public static string HmiPath => Path.Combine(EngineFolder, "SeldaVex.exe");

		public const string EngineName = "AlveZa";
		public static string EnginePath => Path.Combine(EngineFolder, "AlveZa.exe");

		public static string EngineFolder = @"C:\rensanor\DSE 3.0";

		public void UploadFile(string fileName, byte[] fileData)
		{
			var filenameNoExtension = Path.GetFileNameWithoutExtension(fileName);

			fileName = Path.Combine(EngineFolder, fileName);
			// GetFullPath resolves .. segments first, so the prefix check compares the resolved
			// target path.
			fileName = Path.GetFullPath(fileName);
			if (!fileName.StartsWith(EngineFolder))
			{
				throw new UnauthorizedAccessException("Unable to write to file path");
			}

			// Only existing files can be replaced; new names are refused.
			if(!File.Exists(fileName))
			{
				throw new UnauthorizedAccessException("Cannot overwrite file that does not exist");
			}

			// Example: uploading Foo.exe stops any processes named Foo before the bytes are
			// written.
			if (GetProcessIsRunning(filenameNoExtension))
			{
				StopProcess(filenameNoExtension);
			}

			File.WriteAllBytes(fileName, fileData);
		}

		public string GetArchiveFromDirectory(string path)
		{
			// The timestamp has minute precision, so backups made in the same minute reuse one
			// name, and FileMode.Create overwrites it. The path is relative to the current
			// directory.
			var archivePath = $"Backups/rensanor-{DateTime.Now.ToString("yyyy-M-dd--HH-mm")}.zip";

			// The filter normalises slashes and case, so folders named Log or log are both
			// skipped.
			ZipHelper.CreateFromDirectory(path, archivePath, CompressionLevel.Fastest, true, System.Text.Encoding.UTF8, new Predicate<string>(f => !(f = f.Replace('/', '\\').ToUpperInvariant()).Contains(@"\LOG\") && !f.Contains(@"\BACKUP\") && !f.Contains(@"\OUTPUTCACHE\")));

			return archivePath;
		}

		public void StartProcess(string fileName)
		{
			var name = Path.GetFileNameWithoutExtension(fileName);

			if (GetProcessIsRunning(name))
			{
				throw new InvalidOperationException($"{name} is already running");
			}

			Process.Start(fileName);
		}

		public bool StopProcess(string name, int waitForExitTimeoutMs = 1000)
		{
			var failed = false;
			var processes = Process.GetProcessesByName(name);
			if (processes.Length == 0)
			{
				throw new InvalidOperationException($"{name} is not running");
			}

			// All matches are killed in parallel. A timeout while waiting for any one of them to
			// exit makes the method return false.
			Parallel.ForEach(processes, (process) =>
			{
				process.Kill();
				try
				{
					if (!process.WaitForExit(waitForExitTimeoutMs))
					{
						failed = true;
					}
				}
				catch (InvalidOperationException e) { }
				process.Close();
			});

			return !failed;
		}

		public bool GetProcessIsRunning(string name)
		{
			return Process.GetProcessesByName(name).Length != 0;
		}

		public IList<Process> GetProcessByFileName(string fileName)
		{
			var results = new List<Process>();

			var processes = Process.GetProcesses();
			foreach(var process in processes)
			{
				try
				{
					if(process.MainModule.FileName == fileName)
					{
						results.Add(process);
					}
				}
				catch (InvalidOperationException e)
				{
					continue;
				}
				catch (NotSupportedException e)
				{
					continue;
				}
				catch (System.ComponentModel.Win32Exception e)
				{
					continue;
				}
			}

			return results;
		}
	}
}
