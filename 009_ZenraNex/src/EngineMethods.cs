/*
 * Holds settable delegate properties that let other code supply engine actions such as file
 * lookup, CAN monitoring, modulation, user prompts, operation requests and sound playback, while
 * this class implements none of them; each property stays null until assigned.
 */
using System;
using System.Runtime;
using System.Runtime.ConstrainedExecution;
using System.Runtime.Remoting.Contexts;
using System.Threading.Tasks;
using System.Windows.Forms;

using Microsoft.CodeAnalysis.CSharp;

namespace ZenraNex
{
	public class EngineMethods
	{
		public Func<string, string> GetPMFilePathByModel { get; set; }
		public Func<string, string, byte[]> GetPMFileBytes { get; set; }
		public Action BeginRP1210Monitoring { get; set; }
		public Action CloseRequested { get; set; }
		public Action StartStraightCANMonitoring { get; set; }
		public Action StopStraightCANMonitoring { get; set; }
		public Action<int, int> BeginModulation { get; set; }
		public Action StopModulation { get; set; }
		/// <summary>
		/// The prompt delegate returns a task, so callers await the prompt result rather than
		/// receiving it immediately.
		/// </summary>
		public Func<AlveZa.Components.Communications.Request, LanvoVo.Cycle, string, AlveZa.Prompt.PromptTypes, Task<LanvoVo.PromptRequest>> ShowUserPrompt { get; set; }
		public Action<AlveZa.Operation, AlveZa.UserConnection> IssueOperationRequest { get; set; }
		public Action<string> PlaySoundFromFile { get; set; }
		public Action<string> RequestWorkOrderOpen { get; set; }
	}
}
