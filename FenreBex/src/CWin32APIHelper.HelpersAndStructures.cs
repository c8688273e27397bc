/*
 * Gathers instance helpers for zipping a directory tree one file at a time through ZipFile,
 * finding taskbar accessibility objects and button rectangles, reading ODBC diagnostic records,
 * classifying the current user's token elevation, and exchanging null-terminated UTF-16 messages
 * over a named pipe client. Almost every method catches its exceptions, writes them to
 * mobjDiagnostics when that object exists and tracing is on, and returns a neutral value such as
 * false, null, an empty rectangle or an error code instead of throwing. IPCStartPipeConnection
 * connects the pipe client that IPCWriteMsg and IPCReadMsg then use. The remaining declarations
 * are interop structures and ODBC numeric constants, and SQL_SUCCESS is the value that controls
 * the diagnostic loop.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Drawing;
using System.Reflection;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using Microsoft.Win32.SafeHandles;
using FTTimer;
using EvlaRo;
using GalvoTra;
using System.Security.Principal;
using System.Diagnostics;
using System.Text;
using System.IO.Pipes;
using System.Windows.Forms;


namespace FenreBex
{
    public partial class CWin32APIHelper
	{
        #region ++++++++++ FUNCTIONS ++++++++++
        /// <summary>
        /// Adds every file under strDirectory, recursively, to the archive by calling ZipFile once
        /// per file. It returns the first non-NOERROR code and stops there, so files added before
        /// the failure stay in the archive. Each entry name is the parent directory's name, a
        /// backslash and the file's path after the strDirectory prefix. The base path passed to
        /// ZipFile is strDirectory with as many trailing characters removed as the parent name has.
        /// </summary>
        public Int32 ZipDirectory(string strZipFilepath, string strDirectory, bool blnOverwrite = false, genmZipDuplicatesMode venmDuplicates = genmZipDuplicatesMode.All)
		{
			// Start value for a general exception thrown before any ZipFile result. A general
			// exception thrown later returns NOERROR, because every failing code has already
			// returned early.
			genmZipUnzipErrorCode intErrorCode = (genmZipUnzipErrorCode)(-1);

			try
			{
				// Without blnOverwrite an existing archive is not deleted before files are passed
				// to ZipFile.
				if (blnOverwrite && File.Exists(strZipFilepath))
				{ File.Delete(strZipFilepath); }

				// If the tree holds no files, ZipFile is never called and NOERROR is returned.
				string[] strFiles = Directory.GetFiles(strDirectory, "*.*", SearchOption.AllDirectories);
				// GetParent returns null for a root directory, so the Name access throws and the
				// general catch returns -1.
				string strBaseDir = Directory.GetParent(strDirectory).Name;

				foreach (string strFile in strFiles)
				{
					// Skips the archive itself when it lies inside the tree being zipped. The test
					// is an exact, case-sensitive string match against the path that GetFiles
					// returned.
					if (!strZipFilepath.Equals(strFile))
					{
						string strEntryFilepath = strFile.Substring(strDirectory.Length);
						intErrorCode = (genmZipUnzipErrorCode)this.ZipFile(strZipFilepath, strDirectory.Substring(0, (strDirectory.Length - strBaseDir.Length)), strBaseDir + "\\" + strEntryFilepath, false, venmDuplicates);
						if (intErrorCode != genmZipUnzipErrorCode.NOERROR)
						{ return (Int32)intErrorCode; }
					}
				}
				
				// Reached only when every file was added, or when there were no files at all.
				intErrorCode = genmZipUnzipErrorCode.NOERROR;
			}
			catch (DirectoryNotFoundException)
			{ intErrorCode = genmZipUnzipErrorCode.DirNotFound; }
			catch (Exception objException)
			{
				// Tracing needs both a diagnostics object and IsTraceOn. When either is missing,
				// the exception is swallowed without a record.
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]", 1, 0, true, default(genmTraceLineColor), true, false); }
				}
			}

			return (Int32)intErrorCode;
		}

		
		// [WINAPI] -> GROUP: Accessibility
		private Accessibility.IAccessible GetAccessibleTaskbarObject(Accessibility.IAccessible AccessibleMSTaskListWClass)
		{
			// Returns the first child whose own accessible name (child id 0) exactly equals
			// TASKBAR_RUNNINGAPPS_NAME. It returns null when no child matches or when enumeration
			// throws.
			Accessibility.IAccessible AccessibleTask = null;
			
			try
			{
				Accessibility.IAccessible[] AccessibleChildren = GetAccessibleChildren(AccessibleMSTaskListWClass);
				for (Int32 intCounter = 0; intCounter < AccessibleChildren.Length; intCounter++)
				{
					// A child with a null name simply fails the string comparison and is skipped.
					if (AccessibleChildren[intCounter].get_accName(0) == TASKBAR_RUNNINGAPPS_NAME)
					{
						AccessibleTask = AccessibleChildren[intCounter];
						break;
					}
				}
			}
			catch (Exception objException)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]"); }
				}
			}

			return AccessibleTask;
		}

		// [HELPER] -> GROUP: Accessing Private Class Members ------------
		private static FieldInfo GetHkeyField()
		{ return typeof(RegistryKey).GetField("hkey", BindingFlags.NonPublic | BindingFlags.Instance); }

		// [WINAPI] -> GROUP: Diagnostics
		private void GetSQLError(Int16 HandleType, IntPtr Handle, string strDiagnosticPrefix, out string strSQLError)
		{
			// Collects ODBC diagnostic records for the handle. Every record goes to the trace, but
			// only record 1 with a nonzero native error becomes the user-facing text.
			Int16 shrtReturnCode = 0;
			Int16 recordNumber = 0;
			Int32 intNativeError = 0;
			short shrtErrorMsg = 0;

			// A SQLSTATE is five characters, so 7 leaves room for the terminator. Messages longer
			// than the 256-character buffer are cut by the driver.
			StringBuilder strSQLState = new StringBuilder(7);
			StringBuilder strErrorMsg = new StringBuilder(256);
			
			try
			{
				// The out parameter must be assigned on every path. It stays empty when no record
				// 1 with a nonzero native error is found.
				strSQLError = "";
				do
				{
					// ODBC diagnostic records are numbered from 1, so the first call asks for
					// record 1.
					recordNumber = (Int16)(recordNumber + 1);
					shrtReturnCode = SQLGetDiagRec(HandleType, Handle, recordNumber, strSQLState, out intNativeError, strErrorMsg, (Int16)strErrorMsg.Capacity, out shrtErrorMsg);
					
					// The loop continues only while the call returns exactly SQL_SUCCESS.
					// SQL_NO_DATA_FOUND after the last record, or any other code, ends it.
					if (shrtReturnCode == SQL_SUCCESS)
					{
						if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn)
							{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), strDiagnosticPrefix + " -> SQLState = '" + strSQLState + "' -> Error " + intNativeError.ToString() + ": [" + strErrorMsg.ToString() + "]", 0, 0, false, default(genmTraceLineColor), true, false); }
						}

						// For example, if record 1 has native error 0 and record 2 has 208,
						// strSQLError stays empty.
						if (recordNumber == 1 && intNativeError != 0) // Report only the first line error to User
						{ strSQLError = "Error " + intNativeError.ToString() + ": [" + strErrorMsg.ToString() + "]"; }
					}
				} while (shrtReturnCode == SQL_SUCCESS);
			}
			catch (Exception objException)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]", 1, 0, true, default(genmTraceLineColor), true, false); }
				}
				
				// After an exception, the SQLSTATE of the last record read is returned, but only
				// if a native error had been captured before the failure.
				if (intNativeError != 0)
				{ strSQLError = strSQLState.ToString(); }
				else
				{ strSQLError = ""; }
			}
		}

		// [WINAPI] -> GROUP: Graphics
		private Rectangle GetTaskbarButtonLocation(Accessibility.IAccessible AccessibleTaskbar, Int32 intButtonIndex)
		{
			try
			{
				// accLocation reports the screen left, top, width and height of the child whose id
				// is intButtonIndex. On failure the method returns Rectangle's all-zero default.
				Int32 intAccX, intAccY, intAccW, intAccH;
				AccessibleTaskbar.accLocation(out intAccX, out intAccY, out intAccW, out intAccH, intButtonIndex);
				return new Rectangle(intAccX, intAccY, intAccW, intAccH);
			}
			catch (Exception objException)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]", 1, 0, true, default(genmTraceLineColor), true, false); }
				}
			}

			return new Rectangle();
		}
		
		// [WINAPI] -> GROUP: Security
		private bool GetUserElevationStatus(bool blnIsAdmin, WindowsIdentity objIdentity, ref genmUserStatus venmUserStatus)
		{
			// Returns whether the user counts as an administrator and sets venmUserStatus to the
			// reason. blnIsAdmin is the fallback whenever the token cannot decide the answer.
			try
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{ mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, default(genmTraceLineColor)); }
				}

				// Reset first, so an early exit and the unknown-type branch leave the status
				// Unknown, or Inaccessible_User_Token when the token query fails.
				venmUserStatus = genmUserStatus.Unknown;

				if (objIdentity == null)
				{
					if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn)
						{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "objIdentity == null -> Abort and Return False", 0, 0, false, default(genmTraceLineColor), true, false); }
					}
					return blnIsAdmin;
				}

				// The elevation type is a single 32-bit value, so one int of unmanaged memory is
				// enough. The length variable is passed in and receives the size actually written.
				int intTokenInfoLength = Marshal.SizeOf(typeof(int));
				IntPtr objTokenInformation = Marshal.AllocHGlobal(intTokenInfoLength);

				try
				{
					if (GetTokenInformation(objIdentity.Token, TokenInformationClass.TokenElevationType, objTokenInformation, intTokenInfoLength, out intTokenInfoLength) == false)
					{
						venmUserStatus = genmUserStatus.Inaccessible_User_Token;
						if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn)
							{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "GetTokenInformation() -> Returned false -> Could NOT obtain Token Information for the Current User -> Abort and Return blnIsAdmin(" + blnIsAdmin.ToString() + ")", 0, 0, true, genmTraceLineColor.VIOLET, true, false); }
						}
						return blnIsAdmin;
					}
					else
					{
						// Reads the 32-bit value GetTokenInformation wrote into the buffer and
						// casts it to the elevation enum.
						var intElevationType = (TokenElevationType)(UInt32)Marshal.ReadInt32(objTokenInformation);
						switch (intElevationType)
						{
							case TokenElevationType.TokenElevationTypeDefault: // UAC is Off (The token does not have a TI associated with it because UAC is not active or TI is disabled)
								// With the default type, the token cannot show admin membership,
								// so the caller's blnIsAdmin decides between UAC_Off_Admin and
								// UAC_NonAdmin.
								if (blnIsAdmin == true)
								{
									venmUserStatus = genmUserStatus.UAC_Off_Admin;
									if (mobjDiagnostics != null)
									{
										if (mobjDiagnostics.IsTraceOn)
										{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "TokenElevationTypeDefault -> User is Admin -> venmUserStatus=" + venmUserStatus.ToString() + " -> Return True", 0, 0, false, default(genmTraceLineColor), true, false); }
									}
									return true;
								}
								else
								{
									venmUserStatus = genmUserStatus.UAC_NonAdmin;
									if (mobjDiagnostics != null)
									{
										if (mobjDiagnostics.IsTraceOn)
										{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "TokenElevationTypeDefault -> User is NonAdmin -> venmUserStatus=" + venmUserStatus.ToString() + " -> Return False", 0, 0, false, default(genmTraceLineColor), true, false); }
									}
									return false;
								}

							case TokenElevationType.TokenElevationTypeFull: // UAC is On + User is member of Admin Group + App is Privilege-Elevated -> FULL Admin Rights
								venmUserStatus = genmUserStatus.UAC_On_Admin_Elevated;
								if (mobjDiagnostics != null)
								{
									if (mobjDiagnostics.IsTraceOn)
									{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "TokenElevationTypeFull -> User is Admin -> venmUserStatus=" + venmUserStatus.ToString() + " -> Return True", 0, 0, false, default(genmTraceLineColor), true, false); }
								}
								return true;

							// Returns true even though the process is not elevated. The
							// UAC_On_Admin_NonElevated status is what separates this case from the
							// Full case.
							case TokenElevationType.TokenElevationTypeLimited: // UAC is On + User is member of Admin Group + App is Privilege-NonElevated -> Admin-Level (NO Admin Rights)
								venmUserStatus = genmUserStatus.UAC_On_Admin_NonElevated;
								if (mobjDiagnostics != null)
								{
									if (mobjDiagnostics.IsTraceOn)
									{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "TokenElevationTypeLimited -> User is Admin -> venmUserStatus=" + venmUserStatus.ToString() + " -> Return True", 0, 0, false, default(genmTraceLineColor), true, false); }
								}
								return true;

							// An unrecognised type keeps the status Unknown and passes blnIsAdmin
							// back unchanged.
							default:
								if (mobjDiagnostics != null)
								{
									if (mobjDiagnostics.IsTraceOn)
									{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "TokenElevationType is UNKNOWN (" + intElevationType.ToString() + ") -> Return blnIsAdmin(" + blnIsAdmin.ToString() + ")", 0, 0, false, default(genmTraceLineColor), true, false); }
								}
								return blnIsAdmin;
						}
					}
				}
				finally
				{
					// Runs on every return inside the switch as well, so the buffer is freed
					// before the outer finally traces the exit.
					if (objTokenInformation != IntPtr.Zero)
					{ Marshal.FreeHGlobal(objTokenInformation); }
				}
			}
			catch (Exception objException)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]", 1, 0, true, default(genmTraceLineColor), true, false); }
				}
				// Any exception, including a failed allocation, yields false. The outer finally
				// still writes the exit trace.
				return false;
			}
			finally
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{ mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, default(genmTraceLineColor)); }
				}
			}
		}

		// ++++++ Inter-Process Communication (IPC) ++++++
		private bool IPCReadMsg(NamedPipeClientStream objPipeClient, ref string strReceivedMsg, bool blnForceDiagnostics = false)
		{
			bool blnSuccess = false;

			try
			{
				// Cleared first, so a null or unreadable client returns false with an empty
				// string. An exception in mid-read leaves whatever chunks were already appended.
				strReceivedMsg = "";
				if (objPipeClient == null) { return blnSuccess; }

				if (objPipeClient.CanRead)
				{
					// Message mode makes IsMessageComplete meaningful, so the loop reads chunks
					// until one whole message written by the server has been consumed.
					objPipeClient.ReadMode = System.IO.Pipes.PipeTransmissionMode.Message;
					byte[] buffer;
					Int32 intBytesRead;

					do
					{
						// A fresh zeroed buffer for each chunk keeps bytes from the previous chunk
						// from reappearing. 4096 bytes hold 2048 UTF-16 characters.
						buffer = new byte[4096];
						intBytesRead = objPipeClient.Read(buffer, 0, 4096);
						// The whole buffer is decoded and trailing NULs are trimmed. For example,
						// a 10-byte chunk gives 5 characters plus 2043 NULs, and the trim removes
						// those NULs along with the sender's terminator.
						strReceivedMsg = strReceivedMsg + Encoding.Unicode.GetString(buffer).TrimEnd('\0');

						if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn)
							{
								if (mobjDiagnostics.LogHookedMsgs || blnForceDiagnostics)
								{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Received from Pipe CLIENT: " + intBytesRead + " bytes; Message: '" + strReceivedMsg + "'", 1, 0, false, default(genmTraceLineColor), true, false); }
							}
						}

						// Set after the first chunk even if it read zero bytes, so true means the
						// read loop ran, not that text arrived.
						blnSuccess = true;

						objPipeClient.Flush();
					} while (!objPipeClient.IsMessageComplete);

					return blnSuccess;
				}
				else { return blnSuccess; }
			}
			catch (Exception)
			{ return blnSuccess; }
		}

		private bool IPCStartPipeConnection(NamedPipeClientStream objPipeClient)
		{
			// Connect waits up to 10 seconds for the server pipe. On timeout, the TimeoutException
			// handler traces the failure and returns false.
			const int intDefaultTimeout = 10000; //[msec]
			IntPtr objMsgWindowHandle = IntPtr.Zero;
			bool blnIsConnected = false;

			try
			{
				if (objPipeClient == null) { return blnIsConnected; }

				// The start call must succeed and fill objMsgWindowHandle before a message can be
				// posted to that window.
				if (StartFoxtrot64Exe("", "", ref objMsgWindowHandle))
				{
					// If posting fails, no connection is attempted and false is returned.
					if (PostMessage(objMsgWindowHandle, 0x8300u, IntPtr.Zero, IntPtr.Zero))
					{
						// Open named pipe client in connection-mode
						if (!objPipeClient.IsConnected)
						{
							objPipeClient.Connect(intDefaultTimeout);
							blnIsConnected = true;
						}
					}
				}

				return blnIsConnected;
			}
			catch (TimeoutException objTimeoutExcep)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "TimeoutException -> Unable to open named pipe, 'Foxtrot64' -> Error: [" + objTimeoutExcep.ToString() + "]", 5, 0, true, genmTraceLineColor.VIOLET, true, false); }
				}
				return blnIsConnected;
			}
			catch (Exception)
			{ return blnIsConnected; }
		}

		/// <summary>
		/// Sends strSendMsg as UTF-16 with a NUL appended, which is the terminator that IPCReadMsg
		/// trims on the other side.
		/// </summary>
		private bool IPCWriteMsg(NamedPipeClientStream objPipeClient, string strSendMsg, bool blnForceDiagnostics = false)
		{
			bool blnSuccess = false;

			try
			{
				string strDataMsg = "";
				if (objPipeClient == null) { return blnSuccess; }

				if (objPipeClient.CanWrite)
				{

					// For example, "OK" becomes 3 characters, which encode to 6 bytes.
					strDataMsg = strSendMsg + '\0';   // Add null-terminator
					byte[] arrPayLoad = Encoding.Unicode.GetBytes(strDataMsg);
					Int32 intByteCount = arrPayLoad.Length;

					objPipeClient.Write(arrPayLoad, 0, intByteCount);
					// Set before the drain. If WaitForPipeDrain or Flush throws afterwards, the
					// catch still returns true.
					blnSuccess = true;

					if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn)
						{
							if (mobjDiagnostics.LogHookedMsgs || blnForceDiagnostics)
							{ mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Sent " + intByteCount + " bytes; Message: '" + strDataMsg.TrimEnd('\0') + "'", 1, 0, false, default(genmTraceLineColor), true, false); }
						}
					}

					// Blocks until the reading end has consumed every written byte, so the message
					// is read before the method returns.
					objPipeClient.WaitForPipeDrain();

					objPipeClient.Flush();
					return blnSuccess;
				}
				else { return blnSuccess; }
			}
			catch (Exception)
			{ return blnSuccess; }
		}

		private static bool Is32BitAppRunningOn64BitOS()
		{
			// Looks up IsWow64Process at run time, so a kernel32 without that export returns false
			// instead of failing to bind. A failed call also returns false.
			var blnIsWow64 = false;
			var blnIsRetVal = false;

			try
			{

				// A null delegate fails the type pattern, so the result stays false.
				if (CWin32APIHelper.GetIsWow64ProcessDelegate() is IsWow64ProcessDelegate fnIsWow64ProcessDelegate)
				{
					if (fnIsWow64ProcessDelegate(Process.GetCurrentProcess().Handle, out blnIsWow64))
						blnIsRetVal = blnIsWow64;
				}

				return blnIsRetVal;
			}
			catch (Exception)
			{ return blnIsRetVal; }
		}

		/// <summary>
		/// Managed signature used to call the IsWow64Process export through a function pointer.
		/// Both bools are marshalled as 32-bit Win32 BOOL values.
		/// </summary>
		private delegate bool IsWow64ProcessDelegate([In] IntPtr handle, [Out] out bool isWow64Process);

		private static CWin32APIHelper.IsWow64ProcessDelegate GetIsWow64ProcessDelegate()
		{
			try
			{
				// Any failure to load the module or find the export makes the method return null.
				IntPtr ptrKernel32 = LoadLibraryEx("kernel32", IntPtr.Zero, 0x00000008);
				if (ptrKernel32 != IntPtr.Zero)
				{
					IntPtr ptrProcAddress = GetProcAddress(ptrKernel32, "IsWow64Process");
					if (ptrProcAddress != IntPtr.Zero)
						return (IsWow64ProcessDelegate)Marshal.GetDelegateForFunctionPointer(ptrProcAddress, typeof(IsWow64ProcessDelegate));
				}
				else
				{
					Marshal.GetLastWin32Error();
				}

				return null;
			}
			catch (Exception)
			{ return null; }
		}
		#endregion ------ Inter-Process Communication (IPC) ------

		#region ++++++ STRUCTURES ++++++
		/// <summary>
		/// The two dispositions that say whether a registry create call made a new key or opened an
		/// existing one.
		/// </summary>
		[Flags]
		public enum RegistryDispositionValue : uint
		{
			REG_CREATED_NEW_KEY = 0x00000001,
			REG_OPENED_EXISTING_KEY = 0x00000002
		}

		/// <summary>
		/// Sequential layout mirrors the Win32 menu-item record. The string field is marshalled as
		/// a pointer to text.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct MENUITEMINFO
		{
			public uint cbSize;
			public uint fMask;
			public uint fType;
			public uint fState;
			public uint wID;
			public int hSubMenu;
			public int hbmpChecked;
			public int hbmpUnchecked;
			public int dwItemData;
			public string dwTypeDat;
			public uint cch;
			public int hbmpItem;

			// return the size of the structure
			public static uint sizeOf
			{ get { return (uint)Marshal.SizeOf(typeof(MENUITEMINFO)); } }
		}

		/// <summary>
		/// A 64-bit locally unique identifier, split into an unsigned low half and a signed high
		/// half.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct LUID
		{
			public uint LowPart;
			public Int32 HighPart;
		}

		[StructLayout(LayoutKind.Sequential)]
		public struct LUID_AND_ATTRIBUTES
		{
			public LUID pLuid; // Specifies the LUID value
			public uint Attributes; // Bitwise-OR of Privilege Attributes
		}

		/// <summary>
		/// SizeConst 1 reserves room for exactly one privilege entry inline, matching a
		/// PrivilegeCount of 1.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct PRIVILEGE_SET
		{
			public Int32 PrivilegeCount;
			public Int32 Control;
			[MarshalAs(UnmanagedType.ByValArray, SizeConst = 1)]
			public LUID_AND_ATTRIBUTES[] Privilege;
		}

		/// <summary>
		/// The single LUID and its attributes are stored inline, so this layout describes exactly
		/// one privilege.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct TOKEN_PRIVILEGES
		{
			public uint PrivilegeCount;
			public LUID pLuid;
			public uint Attributes;
		}
		

		// SQL Constants:
		public static Int16 SQL_NULL_HANDLE = 0;

		public static UInt16 SQL_ATTR_ODBC_VERSION = 200;
		public static Int16 SQL_OV_ODBC3 = 3;
		/// <summary>
		/// Length marker meaning the string argument is NUL-terminated rather than counted.
		/// </summary>
		public static Int16 SQL_NTS = -3;
		public static Int16 SQL_NEED_DATA = 99;
		
		public static Int16 DEFAULT_RESULT_SIZE = 1024;

		public static string SQL_DRIVER_STR = "DRIVER=SQL SERVER";

		public static Int16 SQL_MAX_MESSAGE_LENGTH = 512;
		public static Int16 SQL_HANDLE_ENV = 1;
		public static Int16 SQL_HANDLE_DBC = 2;
		public static Int16 SQL_HANDLE_STMT = 3;
		public static Int16 SQL_HANDLE_DESC = 4;

		public static UInt16 SQL_DRIVER_NOPROMPT = 0;
		public static UInt16 SQL_DRIVER_COMPLETE = 1;
		public static UInt16 SQL_DRIVER_PROMPT = 2;
		public static UInt16 SQL_DRIVER_COMPLETE_REQUIRED = 3;
		
		/// <summary>
		/// Return codes. GetSQLError keeps reading records only while a call returns SQL_SUCCESS.
		/// </summary>
		public static Int16 SQL_SUCCESS = 0;
		public static Int16 SQL_SUCCESS_WITH_INFO = 1;
		public static Int16 SQL_ERROR = -1;
		public static Int16 SQL_INVALID_HANDLE = -2;
		public static Int16 SQL_NO_DATA_FOUND = 100;

		public static UInt16 SQL_CLOSE = 0;
		public static UInt16 SQL_DROP = 1;
		public static UInt16 SQL_UNBIND = 2;
		public static UInt16 SQL_RESET_PARAMS = 3;

		public static Int16 SQL_CHAR = 1;
		public static Int16 SQL_NUMERIC = 2;
		public static Int16 SQL_DECIMAL = 3;
		public static Int16 SQL_INTEGER = 4;
		public static Int16 SQL_SMALLINT = 5;
		public static Int16 SQL_FLOAT = 6;
		public static Int16 SQL_REAL = 7;
		public static Int16 SQL_DOUBLE = 8;
		public static Int16 SQL_VARCHAR = 12;

		public static Int16 SQL_TYPE_MIN = 1;
		public static Int16 SQL_TYPE_NULL = 0;
		public static Int16 SQL_TYPE_MAX = 12;

		/// <summary>
		/// The C data-type codes reuse the matching SQL type codes, for example SQL_C_LONG equals
		/// SQL_INTEGER, which is 4.
		/// </summary>
		public static Int16 SQL_C_CHAR = SQL_CHAR;
		public static Int16 SQL_C_LONG = SQL_INTEGER;
		public static Int16 SQL_C_SHORT = SQL_SMALLINT;
		public static Int16 SQL_C_FLOAT = SQL_REAL;
		public static Int16 SQL_C_DOUBLE = SQL_DOUBLE;
		#endregion ---------- STRUCTURES ----------
	}
}
