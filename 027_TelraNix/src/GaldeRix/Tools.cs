/*
 * Wraps an RP1210 adapter DLL that is loaded at run time, and adds hex helpers.
 * LoadDLLAndFunctions loads the library, looks up nine exported functions and binds them to
 * delegate fields; AbsBridge and the send helpers then call those fields, and nothing here checks
 * that binding happened first. OpenConnection loads a fixed DLL name and shows an error message on
 * failure. SendMessage wraps an 8-byte payload in a fixed header and sends it, and
 * SendAwaitedMessage also records the command byte and the send time. FreeLibraryAndFunctions
 * disconnects the client and unloads the library.
 */
using BeltadorMessaging;
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

namespace TelraNix.GaldeRix
{
	public static class Tools
	{

		/// <summary>
		/// Disconnects the client held in AbsBridge.CachedUID and frees the library handle;
		/// exceptions are swallowed and the result is always true.
		/// </summary>
		[HandleProcessCorruptedStateExceptions]
		public static bool FreeLibraryAndFunctions()
		{

			try
			{
				pRP1210_ClientDisconnect(AbsBridge.CachedUID);
				FreeLibrary(pDLL);
			}
			catch (Exception e)
			{

			}
			return true;

		}

		/// <summary>
		/// Formats bytes as upper-case hex pairs separated by spaces, for example {0x02, 0x3E}
		/// gives "02 3E".
		/// </summary>
		public static string GetHexStringFromBytes(byte[] data)
		{
			return BitConverter.ToString(data).Replace("-", " ");
		}


		/// <summary>
		/// Reverses GetHexStringFromBytes: it splits on spaces, skipping repeated ones, and parses
		/// each token as hex, so "02  10 F0" gives {0x02, 0x10, 0xF0}. A token that is not hex
		/// throws FormatException, and one above FF throws OverflowException.
		/// </summary>
		public static byte[] GetBytesFromString(string sIncoming)
		{
			var values = sIncoming.Split(" ".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
			var size = values.Length - 1;
			byte[] retVal = new byte[size + 1];

			for (int n = 0; n <= retVal.Length - 1; n++)
				retVal[n] = byte.Parse(values[n], System.Globalization.NumberStyles.HexNumber);

			return retVal;
		}


		/// <summary>
		/// Returns the first index at or after iStartAt where the whole delimiter occurs, or -1 if
		/// there is none. For {1, 2, 3, 2, 3} with delimiter {2, 3} and start 2 the result is 3. A
		/// first-byte match too close to the end to hold the delimiter is skipped, and the
		/// delimiter must not be empty.
		/// </summary>
		public static int ByteIndexOf(byte[] btIn, byte[] btDelimiter, int iStartAt = 0)
		{
			bool fOK = true;

			for (int nP = iStartAt; nP <= btIn.Length - 1; nP++)
			{

				if (btDelimiter[0] == btIn[nP])
				{
					if (btIn.Length - nP >= btDelimiter.Length)
					{
						fOK = true;
						for (int n = 0; n <= btDelimiter.Length - 1; n++)
						{
							if (!(btIn[nP + n] == btDelimiter[n]))
							{
								fOK = false;
								break;
							}
						}
						if (fOK) return nP;
					}
				}
			}
			return -1;
		}

		[HandleProcessCorruptedStateExceptions]
		public static void OpenConnection()
		{
			// We need to try to verify that the appropriate DPA is installed by trying to find and load it.
			if (LoadDLLAndFunctions("DGDPA5MA.dll") != true)
			{
				// Shows the error and returns normally, so callers learn of the failure only when
				// a later call on the unbound delegates fails.
				new MessageDisplay("UNABLE TO LOAD DPA DLL! CRITICAL ERROR!", Theme.Themes.Error);
			}
		}

		/// <summary>
		/// Returns true only if the library loads and all nine exports are found. Any failure
		/// returns false before delegates are created, so the delegate fields keep whatever an
		/// earlier successful load bound.
		/// </summary>
		[HandleProcessCorruptedStateExceptions]
		public static bool LoadDLLAndFunctions(string szDLLToLoad)
		{
			// This flag becomes true when any function is missing, and true means failure.
			bool bFunctionMissing = false;
			// pDLL is overwritten even when the load fails, which leaves it zero.
			pDLL = LoadLibrary(szDLLToLoad);

			if (pDLL == IntPtr.Zero)
			{
				return false;
			}
			else
			{
				// Initialize the values so that we can double-check them.
				fpRP1210_ClientConnect = IntPtr.Zero;
				fpRP1210_ClientDisconnect = IntPtr.Zero;
				fpRP1210_SendMessage = IntPtr.Zero;
				fpRP1210_ReadMessage = IntPtr.Zero;
				fpRP1210_SendCommand = IntPtr.Zero;
				fpRP1210_ReadVersion = IntPtr.Zero;
				fpRP1210_ReadDetailedVersion = IntPtr.Zero;
				fpRP1210_GetHardwareStatus = IntPtr.Zero;
				fpRP1210_GetErrorMsg = IntPtr.Zero;

				//Get Function Pointers
				fpRP1210_ClientConnect = GetProcAddress(pDLL, "RP1210_ClientConnect");
				fpRP1210_ClientDisconnect = GetProcAddress(pDLL, "RP1210_ClientDisconnect");
				fpRP1210_SendMessage = GetProcAddress(pDLL, "RP1210_SendMessage");
				fpRP1210_ReadMessage = GetProcAddress(pDLL, "RP1210_ReadMessage");
				fpRP1210_SendCommand = GetProcAddress(pDLL, "RP1210_SendCommand");
				fpRP1210_ReadVersion = GetProcAddress(pDLL, "RP1210_ReadVersion");
				fpRP1210_ReadDetailedVersion = GetProcAddress(pDLL, "RP1210_ReadDetailedVersion");
				fpRP1210_GetHardwareStatus = GetProcAddress(pDLL, "RP1210_GetHardwareStatus");
				fpRP1210_GetErrorMsg = GetProcAddress(pDLL, "RP1210_GetErrorMsg");

				//Check to see if any of the Function Pointers are missing.
				if (System.IntPtr.Zero == fpRP1210_ClientConnect)
					bFunctionMissing = true;
				if (System.IntPtr.Zero == fpRP1210_ClientDisconnect)
					bFunctionMissing = true;
				if (System.IntPtr.Zero == fpRP1210_SendMessage)
					bFunctionMissing = true;
				if (System.IntPtr.Zero == fpRP1210_ReadMessage)
					bFunctionMissing = true;
				if (System.IntPtr.Zero == fpRP1210_SendCommand)
					bFunctionMissing = true;
				if (System.IntPtr.Zero == fpRP1210_ReadVersion)
					bFunctionMissing = true;
				if (System.IntPtr.Zero == fpRP1210_ReadDetailedVersion)
					bFunctionMissing = true;
				if (System.IntPtr.Zero == fpRP1210_GetHardwareStatus)
					bFunctionMissing = true;
				if (System.IntPtr.Zero == fpRP1210_GetErrorMsg)
					bFunctionMissing = true;

				if (bFunctionMissing)
				{
					return false;
				}
				else
				{
					// Each delegate calls straight into the library and stays usable only while
					// pDLL is loaded.
					pRP1210_ClientConnect = (RP1210ClientConnect)Marshal.GetDelegateForFunctionPointer(fpRP1210_ClientConnect, typeof(RP1210ClientConnect));
					pRP1210_ClientDisconnect = (RP1210ClientDisconnect)Marshal.GetDelegateForFunctionPointer(fpRP1210_ClientDisconnect, typeof(RP1210ClientDisconnect));
					pRP1210_SendMessage = (RP1210SendMessage)Marshal.GetDelegateForFunctionPointer(fpRP1210_SendMessage, typeof(RP1210SendMessage));
					pRP1210_ReadMessage = (RP1210ReadMessage)Marshal.GetDelegateForFunctionPointer(fpRP1210_ReadMessage, typeof(RP1210ReadMessage));
					pRP1210_SendCommand = (RP1210SendCommand)Marshal.GetDelegateForFunctionPointer(fpRP1210_SendCommand, typeof(RP1210SendCommand));
					pRP1210_ReadVersion = (RP1210ReadVersion)Marshal.GetDelegateForFunctionPointer(fpRP1210_ReadVersion, typeof(RP1210ReadVersion));
					pRP1210_ReadDetailedVersion = (RP1210ReadDetailedVersion)Marshal.GetDelegateForFunctionPointer(fpRP1210_ReadDetailedVersion, typeof(RP1210ReadDetailedVersion));
					pRP1210_GetHardwareStatus = (RP1210GetHardwareStatus)Marshal.GetDelegateForFunctionPointer(fpRP1210_GetHardwareStatus, typeof(RP1210GetHardwareStatus));
					pRP1210_GetErrorMsg = (RP1210GetErrorMsg)Marshal.GetDelegateForFunctionPointer(fpRP1210_GetErrorMsg, typeof(RP1210GetErrorMsg));
					return true;

				}
			}
		}

		/// <summary>
		/// Sends a message through the supplied <paramref name="clientId"/> specified. 
		/// </summary>
		/// <param name="clientId">The CAN Client ID which to send the message</param>
		/// <param name="bytes">The bytes of the message to send</param>
		/// <returns>True if successful, false otherwise.</returns>
		[HandleProcessCorruptedStateExceptions]
		public static bool SendAwaitedMessage(short clientId, byte[] bytes)
		{
			// bytes[1] is kept as the command byte that AbsBridge.ErrorReceived reports, so the
			// array needs at least 2 bytes, and 8 for SendMessage. LastWriteTime is set after the
			// send whatever its outcome.
			LastCommand = bytes[1];
			bool value = SendMessage(clientId, bytes);
			LastWriteTime = DateTime.Now;
			return value;

		}

		public static DateTime LastWriteTime { get; set; }
		
		public static byte LastCommand { get; set; } = 0xFF;

		/// <summary>
		/// Builds a 14-byte buffer of five fixed header bytes and the first eight payload bytes,
		/// then sends the first 13 bytes with the notify and block flags both 0. Returns true only
		/// when the native send returns 0. A payload shorter than 8 bytes, or unbound delegates,
		/// throw and give false, and payload bytes after the eighth are ignored.
		/// </summary>
		[HandleProcessCorruptedStateExceptions]
		public static bool SendMessage(short nClientID, byte[] msgBytes)
		{
			try
			{
				var mssg = new byte[14];
				mssg[0] = 0x01;
				mssg[1] = 0x1B;
				mssg[2] = 0xDA;
				mssg[3] = 0x0B;
				mssg[4] = 0xFA; // Physical Request ID (tester)
				mssg[5] = msgBytes[0];
				mssg[6] = msgBytes[1];
				mssg[7] = msgBytes[2];
				mssg[8] = msgBytes[3];
				mssg[9] = msgBytes[4];
				mssg[10] = msgBytes[5];
				mssg[11] = msgBytes[6];
				mssg[12] = msgBytes[7];

				// 5 header bytes plus 8 payload bytes.
				short cMsgSize = 13;

				return pRP1210_SendMessage(nClientID, mssg, cMsgSize, 0, 0) == 0;
			}
			catch (Exception e)
			{
				return false;
			}
		}

		/// <summary>
		/// Passed as the command number to RP1210_SendCommand by AbsBridge.OpenConnection.
		/// </summary>
		public static short RP1210_Set_All_Filters_States_to_Pass = 3;
		/// <summary>
		/// Hex payloads for GetBytesFromString, each eight bytes long as SendMessage needs.
		/// </summary>
		internal static readonly string ENTER_DIAGNOSTIC = "02 10 F0 00 00 00 00 00";
		internal static readonly string EXIT_DIAGNOSTIC = "02 10 81 00 00 00 00 00";
		internal static readonly string TESTER_PRESENT = "02 3E 01 00 00 00 00 00";
		internal static readonly string VALVE_SAMPLE = "05 B1 00 2B 03 00 00 00";

		#region DPA Function Defines
		// RP1210A Definitons
		[UnmanagedFunctionPointer(CallingConvention.Winapi)]
		public delegate short RP1210ClientConnect(IntPtr hwndClient, short nDeviceId, StringBuilder fpchProtocol, Int32 lSendBuffer, Int32 lReceiveBuffer, short nIsAppPacketizingIncomingMsgs);
		[UnmanagedFunctionPointer(CallingConvention.Winapi)]
		public delegate short RP1210ClientDisconnect(short nClientID);
		[UnmanagedFunctionPointer(CallingConvention.Winapi)]
		public delegate short RP1210SendMessage(short nClientID, Byte[] fpchClientMessage, short nMessageSize, short nNotifyStatusOnTx, short nBlockOnSend);
		[UnmanagedFunctionPointer(CallingConvention.Winapi)]
		public delegate short RP1210ReadMessage(short nClientID, Byte[] fpchAPIMessage, short nBufferSize, short nBlockOnSend);
		[UnmanagedFunctionPointer(CallingConvention.Winapi)]
		public delegate short RP1210SendCommand(short nCommandNumber, short nClientID, StringBuilder fpchClientCommand, short nMessageSize);
		[UnmanagedFunctionPointer(CallingConvention.Winapi)]
		public delegate void RP1210ReadVersion(StringBuilder fpchDLLMajorVersion, StringBuilder fpchDLLMinorVersion, StringBuilder fpchAPIMajorVersion, StringBuilder fpchAPIMinorVersion);
		[UnmanagedFunctionPointer(CallingConvention.Winapi)]
		public delegate short RP1210ReadDetailedVersion(short nClientID, StringBuilder fpchAPIVersionInfo, StringBuilder fpchDLLVersionInfo, StringBuilder fpchFWVersionInfo);
		[UnmanagedFunctionPointer(CallingConvention.Winapi)]
		public delegate short RP1210GetHardwareStatus(short nClientID, StringBuilder fpchClientInfo, short nInfoSize, short nBlockOnRequest);
		[UnmanagedFunctionPointer(CallingConvention.Winapi)]
		public delegate short RP1210GetErrorMsg(short err_code, StringBuilder fpchMessage);
		#endregion

		#region API Function Defines
		/// <summary>
		/// kernel32 imports used to load the library, resolve its exports by name and unload it.
		/// </summary>
		[DllImport("kernel32", CharSet = CharSet.Ansi, SetLastError = true)]
		public static extern IntPtr LoadLibrary(string dllToLoad);
		[DllImport("kernel32", CharSet = CharSet.Ansi, SetLastError = true)]
		public static extern IntPtr GetProcAddress(IntPtr hModule, string procName);
		[DllImport("kernel32", CharSet = CharSet.Ansi, SetLastError = true)]
		public static extern bool FreeLibrary(IntPtr hModule);
		#endregion 

		#region DPA Pointers
		/// <summary>
		/// Module handle from LoadLibrary; zero when loading failed.
		/// </summary>
		public static IntPtr pDLL;
		/// <summary>
		/// Raw export addresses, reset and refilled on each LoadDLLAndFunctions call and checked
		/// against zero there.
		/// </summary>
		public static IntPtr fpRP1210_ClientConnect;
		public static IntPtr fpRP1210_ClientDisconnect;
		public static IntPtr fpRP1210_SendMessage;
		public static IntPtr fpRP1210_ReadMessage;
		public static IntPtr fpRP1210_SendCommand;
		public static IntPtr fpRP1210_ReadVersion;
		public static IntPtr fpRP1210_ReadDetailedVersion;
		public static IntPtr fpRP1210_GetHardwareStatus;
		public static IntPtr fpRP1210_GetErrorMsg;
		#endregion

		#region DPA Delegate Variables
		/// <summary>
		/// Callable delegates that stay null until a successful load; calling one before that
		/// throws NullReferenceException.
		/// </summary>
		public static RP1210ClientConnect pRP1210_ClientConnect;
		public static RP1210ClientDisconnect pRP1210_ClientDisconnect;
		public static RP1210SendMessage pRP1210_SendMessage;
		public static RP1210ReadMessage pRP1210_ReadMessage;
		public static RP1210SendCommand pRP1210_SendCommand;
		public static RP1210ReadVersion pRP1210_ReadVersion;
		public static RP1210ReadDetailedVersion pRP1210_ReadDetailedVersion;
		public static RP1210GetHardwareStatus pRP1210_GetHardwareStatus;
		public static RP1210GetErrorMsg pRP1210_GetErrorMsg;
		#endregion
	}
}
