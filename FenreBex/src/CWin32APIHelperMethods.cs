using System;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;

// Added References
using System.Management;

using System.Windows.Forms;
using GalvoTra;
using FenreBex.Classes;
using FenreBex.StructTypes;
using Accessibility;
using System.Diagnostics;
using System.IO;
using System.IO.Pipes;
using System.Security.AccessControl;
using System.Security.Principal;

namespace FenreBex
{
	public partial class CWin32APIHelper
	{
		#region "GetDesktopWindow_API(...)"
		/// <summary>
		/// This Method returns the Window Handle of the Desktop Window.  It uses the Win32 API Function, 'GetDesktopWindow()'
		/// </summary>
		public IntPtr GetDesktopWindow_API()
		{
			IntPtr intptrWindowHandle = (IntPtr)0;
			try
			{
				intptrWindowHandle = GetDesktopWindow();
				return intptrWindowHandle;
			}
			catch (Exception e)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + e.ToString() + "]", 1, 0, true);
					}
				}
				return intptrWindowHandle;
			}
			finally
			{
			}
		}
		#endregion

		#region "GetKnownFolder(...)"
		/// <summary>
		/// This Method returns the path of the provided known folder.
		/// </summary>
		public string GetKnownFolder(genmKnownFolder venmKnownFolder)
		{
			IntPtr pszPath = IntPtr.Zero;
			Guid gApplicationData = new Guid("{00000000-0000-0000-0000-000000000000}");
			Boolean blnGUIDFound = true;

			try
			{
				switch (venmKnownFolder)
				{
					case genmKnownFolder.Contacts:
						gApplicationData = CKnownFolder.Contacts;
						break;
					case genmKnownFolder.Downloads:
						gApplicationData = CKnownFolder.Downloads;
						break;
					case genmKnownFolder.Links:
						gApplicationData = CKnownFolder.Links;
						break;
					case genmKnownFolder.LocalAppData:
						gApplicationData = CKnownFolder.LocalAppData;
						break;
					case genmKnownFolder.Music:
						gApplicationData = CKnownFolder.Music;
						break;
					case genmKnownFolder.Pictures:
						gApplicationData = CKnownFolder.Pictures;
						break;
					case genmKnownFolder.Videos:
						gApplicationData = CKnownFolder.Videos;
						break;
					default:
						blnGUIDFound = false;
						break;
				}

				if (blnGUIDFound)
				{
					// The call returns 0 on success. The string is copied out before the finally
					// block frees the buffer.
					if (SHGetKnownFolderPath(gApplicationData, 0, (IntPtr)0, out pszPath) == 0)
					{
						return Marshal.PtrToStringUni(pszPath);
					}
					else
					{
						return "";
					}
				}
				else
				{
					return "";
				}
			}
			catch (Exception e)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + e.ToString() + "]", 5, 0, true, genmTraceLineColor.cDARK_RED);
					}
				}
				// An exception gives a single space, while an unknown folder or a failed lookup
				// gives an empty string, so callers can tell the two apart.
				return " ";
			}
			finally
			{
				// Call release on the additional allocated memory...
				Marshal.FreeCoTaskMem(pszPath);
			}
		}
		#endregion

		#region "GetExcelWindowFromHandle(...)"
		/// <summary>
		/// This Method returns a structure which holds the Excel.Window object, if provided a Window Handle to an Excel Window.  
		/// This code is expected to work on all Windows Operating Systems.
		/// </summary>
		/// <param name="intWindowHandle"></param>
		/// <returns></returns>
		public Excel.Window GetExcelWindowFromHandle(IntPtr intWindowHandle)
		{
			Guid guid = new Guid("{00020400-0000-0000-C000-000000000046}");
			Excel.Window MsWindow = null;

			try
			{
				// The handle is narrowed to int for this call, and the object comes back only when
				// the call returns S_OK; any other result gives null, so callers must check for
				// null.
				HRESULT hr = AccessibleObjectFromWindow((int)intWindowHandle, OBJID_NATIVEOM, guid.ToByteArray(), ref MsWindow);

				if (hr == HRESULT.S_OK)
				{
					return MsWindow;
				}
				else
				{
					return null;
				}
			}
			catch (Exception e)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + e.ToString() + "]", 5, 0, true, genmTraceLineColor.cDARK_RED);
					}
				}
				return null;
			}
		}
		#endregion		

		#region "GetExeInfoFromHwnd_64Bit(...)"
		/// <summary>
		/// Calls the Win64Helpe64.exe across outgoing IPC to return the ExeInformation and strErrorMessage.
		/// </summary>
		public Boolean GetExeInfoFromHwnd_64Bit(IntPtr hwndTopParentWindow, ref string strExeDirectory, ref string strExeFileName, ref string strFileDescription, ref string strFileVersion, ref string strExceptionError, Boolean blnForceDiagnostics = false)
		{
			NamedPipeClientStream objPipeClientStream = null;
			string strReceivedMsg = "";
			Boolean blnRetVal = false;

			// Only the directory and file name are cleared here; the description, version and
			// error arguments keep whatever the caller passed in unless the helper sends new
			// values.
			strExeDirectory = "";
			strExeFileName = "";

			try
			{
				// A zero handle returns false before any pipe is opened, so no connection attempt
				// is made and no trace is written.
				if (hwndTopParentWindow == IntPtr.Zero)
				{
					return blnRetVal;
				}

				// The pipe is opened with anonymous impersonation, so the helper process at the
				// other end cannot act under this caller's identity.
				objPipeClientStream = new NamedPipeClientStream(".", "Foxtrot64", PipeDirection.InOut, PipeOptions.None, TokenImpersonationLevel.Anonymous);

				if (objPipeClientStream != null)
				{
					if (IPCStartPipeConnection(objPipeClientStream) == true)
					{
						// Message read mode makes each IPCReadMsg call return one whole reply,
						// which the fixed read order below depends on.
						objPipeClientStream.ReadMode = PipeTransmissionMode.Message;

						if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn)
							{
								if (mobjDiagnostics.LogHookedMsgs == true || blnForceDiagnostics == true)
								{
									mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Pipe ('Foxtrot64') -> Successfully CONNECTED!", 1, 0);
									mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "hwndTopParentWindow => " + hwndTopParentWindow.ToString("X"), 1, 0);
								}
							}
						}

						// Send message...
						if (IPCWriteMsg(objPipeClientStream, "GetExeInfoFromHwnd", blnForceDiagnostics) == true)
						{
							// Send Window handle as a string...
							if (IPCWriteMsg(objPipeClientStream, hwndTopParentWindow.ToString(), blnForceDiagnostics) == true)
							{
								// Did we receive a message...
								if (IPCReadMsg(objPipeClientStream, ref strReceivedMsg, blnForceDiagnostics) == true)
								{
									if (mobjDiagnostics != null)
									{
										if (mobjDiagnostics.IsTraceOn)
										{
											if (mobjDiagnostics.LogHookedMsgs == true || blnForceDiagnostics == true)
											{
												mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "strReceivedMsg = '" + strReceivedMsg + "'", 1, 0);
											}
										}
									}

									// Were there any errors?
									if (strReceivedMsg.ToUpper() == "FALSE")
									{
										blnRetVal = false;
										if (IPCReadMsg(objPipeClientStream, ref strReceivedMsg, blnForceDiagnostics) == true)
										{
											// We got an error message...
											strExceptionError = strReceivedMsg;

											if (mobjDiagnostics != null)
											{
												if (mobjDiagnostics.IsTraceOn)
												{
													if (mobjDiagnostics.LogHookedMsgs == true || blnForceDiagnostics == true)
													{
														mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Foxtrot64.CWin64Helper.GetExeInfoFromHwnd() -> Returned strExceptionError -> '" + strExceptionError + "'", 5, 0);
													}
												}
											}
										}
									}
									else
									{
										if (mobjDiagnostics != null)
										{
											if (mobjDiagnostics.IsTraceOn)
											{
												if (mobjDiagnostics.LogHookedMsgs == true || blnForceDiagnostics == true)
												{
													mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Foxtrot64.CWin64Helper.GetExeInfoFromHwnd() -> Returned True", 5, 0);
												}
											}
										}

										// After a success reply, four messages follow in this
										// order: directory, file name, description, version. The
										// result is true only when all four are read. If one read
										// fails, the fields read before it stay set and false is
										// returned.
										if (IPCReadMsg(objPipeClientStream, ref strReceivedMsg, blnForceDiagnostics) == true)
										{
											strExeDirectory = strReceivedMsg;

											if (mobjDiagnostics != null)
											{
												if (mobjDiagnostics.IsTraceOn)
												{
													if (mobjDiagnostics.LogHookedMsgs == true || blnForceDiagnostics == true)
													{
														mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Foxtrot64.CWin64Helper.GetExeInfoFromHwnd() -> Returned strExeDirectory -> '" + strExeDirectory + "'", 5, 0);
													}
												}
											}

											if (IPCReadMsg(objPipeClientStream, ref strReceivedMsg, blnForceDiagnostics) == true)
											{
												strExeFileName = strReceivedMsg;

												if (mobjDiagnostics != null)
												{
													if (mobjDiagnostics.IsTraceOn)
													{
														if (mobjDiagnostics.LogHookedMsgs == true || blnForceDiagnostics == true)
														{
															mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Foxtrot64.CWin64Helper.GetExeInfoFromHwnd() -> Returned strExeFileName -> '" + strExeFileName + "'", 5, 0);
														}
													}
												}

												if (IPCReadMsg(objPipeClientStream, ref strReceivedMsg, blnForceDiagnostics) == true)
												{
													strFileDescription = strReceivedMsg;

													if (mobjDiagnostics != null)
													{
														if (mobjDiagnostics.IsTraceOn)
														{
															if (mobjDiagnostics.LogHookedMsgs == true || blnForceDiagnostics == true)
															{
																mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Foxtrot64.CWin64Helper.GetExeInfoFromHwnd() -> Returned strFileDescription -> '" + strFileDescription + "'", 5, 0);
															}
														}
													}

													if (IPCReadMsg(objPipeClientStream, ref strReceivedMsg, blnForceDiagnostics) == true)
													{
														strFileVersion = strReceivedMsg;

														if (mobjDiagnostics != null)
														{
															if (mobjDiagnostics.IsTraceOn)
															{
																if (mobjDiagnostics.LogHookedMsgs == true || blnForceDiagnostics == true)
																{
																	mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Foxtrot64.CWin64Helper.GetExeInfoFromHwnd() -> Returned strFileVersion -> '" + strFileVersion + "'", 5, 0);
																}
															}
														}

														blnRetVal = true;
													}
												}
											}
										}
									}
								}
							}
						}
					}
				}
				return blnRetVal;
			}
			catch (System.TimeoutException e)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						if (mobjDiagnostics.LogHookedMsgs == true || blnForceDiagnostics == true)
						{
							mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "TimeoutException -> Unable to open named pipe, 'Foxtrot64' -> Error: [" + e.ToString() + "]", 5, 0, true, genmTraceLineColor.cDARK_RED);
						}
					}
				}
				return blnRetVal;
			}

			catch (Exception e)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						if (mobjDiagnostics.LogHookedMsgs == true || blnForceDiagnostics == true)
						{
							mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error: [" + e.ToString() + "]", 5, 0, true, genmTraceLineColor.cDARK_RED);
						}
					}
				}
				return blnRetVal;
			}
			finally
			{
				// The pipe is flushed only while still connected, then closed on every path,
				// including the early return for a zero handle and both catch blocks.
				if (objPipeClientStream != null)
				{
					if (objPipeClientStream.IsConnected == true)
					{
						objPipeClientStream.Flush();
					}
					objPipeClientStream.Close();
					objPipeClientStream = null;
				}
			}
		}
		#endregion

		#region "GetFileWritePermissions(...)"
		/// <summary>
		/// Retrieves boolean that specifies whether a file has write permissions.
		/// </summary>
		public Boolean GetFileWritePermissions(string strFileFullPath)
		{
			AuthorizationRuleCollection arrRules;
			Boolean blnRetVal = false;
			// This runs outside the try block, so a bad path or access failure here reaches the
			// caller instead of returning false.
			FileSecurity fSecurity = File.GetAccessControl(strFileFullPath);

			try
			{
				if (fSecurity == null)
				{
					blnRetVal = false;
					return blnRetVal;
				}
				else
				{
					arrRules = fSecurity.GetAccessRules(true, true, typeof(SecurityIdentifier));

					if (arrRules == null)
					{
						blnRetVal = false;
						return blnRetVal;
					}
					else
					{
						foreach (FileSystemAccessRule rule in arrRules)
						{
							// Rights are compared for exact equality, so a rule that combines
							// FullControl with other bits, or grants only some of its bits, does
							// not match. Any exact FullControl deny rule for the current user ends
							// the check with false at once.
							if (rule.FileSystemRights == FileSystemRights.FullControl && RuleAppliesToCurrentUser(rule))
							{
								if (rule.AccessControlType == AccessControlType.Allow)
								{
									blnRetVal = true;
								}

								if (rule.AccessControlType == AccessControlType.Deny)
								{
									return false;
								}
							}
						}

						// Within this loop a Write allow for the current user sets true, and a
						// Write deny for the current user ends the check with false at once.
						// With no matching rule in either loop the result stays false.
						foreach (FileSystemAccessRule rule in arrRules)
						{
							// It does not actually check for Write specifically, but at minimum the user must be able to open 
							// this file with write access in order to update the file later...
							if ((rule.FileSystemRights & FileSystemRights.Write) != 0 && RuleAppliesToCurrentUser(rule))
							{
								if (rule.AccessControlType == AccessControlType.Allow && (rule.FileSystemRights & FileSystemRights.Write) == FileSystemRights.Write)
								{
									blnRetVal = true;
								}

								if (rule.AccessControlType == AccessControlType.Deny)
								{
									return false;
								}
							}
						}

						return blnRetVal;
					}
				}
			}
			catch (Exception e)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + e.ToString() + "]", 5, 0, true, genmTraceLineColor.cDARK_RED);
					}
				}
				return blnRetVal;
			}
			finally
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), 5, genmTraceLineColor.cLIGHTVIOLET);
					}
				}
			}
		}
		#endregion

		#region "RuleAppliesToCurrentUser(...)"
		/// <summary>
		/// Returns true when the rule is for the current user or one of the current user's groups.
		/// </summary>
		private static Boolean RuleAppliesToCurrentUser(FileSystemAccessRule rule)
		{
			using (WindowsIdentity objIdentity = WindowsIdentity.GetCurrent())
			{
				return rule.IdentityReference.Equals(objIdentity.User) || (objIdentity.Groups != null && objIdentity.Groups.Contains(rule.IdentityReference));
			}
		}
		#endregion

		#region "GetFileReadPermissions(...)"
		/// <summary>
		/// Retrieves boolean that specifies whether a file has 'Read' permissions; Must have 'Read' permissions to open and 'Read' data from file.
		/// </summary>
		public Boolean GetFileReadPermissions(string strFileFullPath)
		{
			AuthorizationRuleCollection arrRules;
			Boolean blnRetVal = false;
			// This runs outside the try block, so a bad path or access failure here reaches the
			// caller instead of returning false.
			FileSecurity fSecurity = File.GetAccessControl(strFileFullPath);

			try
			{
				if (fSecurity == null)
				{
					blnRetVal = false;
					return blnRetVal;
				}
				else
				{
					arrRules = fSecurity.GetAccessRules(true, true, typeof(SecurityIdentifier));

					if (arrRules == null)
					{
						blnRetVal = false;
						return blnRetVal;
					}
					else
					{
						foreach (FileSystemAccessRule rule in arrRules)
						{
							// Rights are compared for exact equality. An exact FullControl deny for
							// the current user returns false before any Read rule is looked at.
							if (rule.FileSystemRights == FileSystemRights.FullControl && RuleAppliesToCurrentUser(rule))
							{
								if (rule.AccessControlType == AccessControlType.Allow)
								{
									blnRetVal = true;
								}

								if (rule.AccessControlType == AccessControlType.Deny)
								{
									return false;
								}
							}
						}

						// A Read deny for the current user overrides any earlier result, including
						// a FullControl allow from the loop above.
						foreach (FileSystemAccessRule rule in arrRules)
						{
							if ((rule.FileSystemRights & FileSystemRights.Read) != 0 && RuleAppliesToCurrentUser(rule))
							{
								if (rule.AccessControlType == AccessControlType.Allow && (rule.FileSystemRights & FileSystemRights.Read) == FileSystemRights.Read)
								{
									blnRetVal = true;
								}

								if (rule.AccessControlType == AccessControlType.Deny)
								{
									return false;
								}
							}
						}

						return blnRetVal;
					}
				}
			}
			catch (Exception e)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + e.ToString() + "]", 5, 0, true, genmTraceLineColor.cDARK_RED);
					}
				}
				return blnRetVal;
			}
			finally
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), 5, genmTraceLineColor.cLIGHTVIOLET);
					}
				}
			}
		}
		#endregion

		#region "GetFocus_API(...)"
		/// <summary>
		/// This Method returns the Window Handle of the Window that has the current input focus.  It uses the Win32 API Function, 'GetFocus()'
		/// </summary>
		public IntPtr GetFocus_API()
		{
			IntPtr intptrWindowHandle = (IntPtr)0;
			try
			{
				intptrWindowHandle = GetFocus();
				return intptrWindowHandle;
			}
			catch (Exception e)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + e.ToString() + "]", 1, 0, true);
					}
				}
				return intptrWindowHandle;
			}
			finally
			{
			}
		}
		#endregion

		#region "GetForegroundWindow_API(...)"
		/// <summary>
		/// This Method returns the Window Handle of the Foreground Window.  It uses the Win32 API Function, 'GetForegroundWindow()'
		/// </summary>
		public IntPtr GetForegroundWindow_API()
		{
			IntPtr intptrWindowHandle = (IntPtr)0;
			try
			{
				intptrWindowHandle = GetForegroundWindow();
				return intptrWindowHandle;
			}
			catch (Exception e)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + e.ToString() + "]", 1, 0, true);
					}
				}
				return intptrWindowHandle;
			}
			finally
			{
			}
		}
		#endregion


		#region "GetFunctionAddress(.)"
		/// <summary>
		/// Calls Win32 API function of GetProcAddress(...) to acquire the Function Address of the provided operating system function.
		/// </summary>
		/// <param name="intptrModuleHandle"></param>
		/// <param name="strFunctionName"></param>
		/// <returns></returns>
		public IntPtr GetFunctionAddress(IntPtr intptrModuleHandle, string strFunctionName)
		{
			IntPtr intptrFunctionAddress = IntPtr.Zero;
			try
			{
				// Trace Enter...
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod(), 5, genmTraceLineColor.cLIGHTVIOLET);
					}
				}

				// A zero module handle returns IntPtr.Zero without calling GetProcAddress; callers
				// must treat zero as failure.
				if (intptrModuleHandle == IntPtr.Zero)
				{
					if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn)
						{
							mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "intptrModuleHandle = IntPtr.Zero -> Invalid Module Handle -> Exit Function -> Return False", 5, 0, false, genmTraceLineColor.cLIGHTVIOLET);
						}
					}
				}
				else
				{
					// The name is passed as given, so it must match the exported name exactly.
					intptrFunctionAddress = GetProcAddress(intptrModuleHandle, strFunctionName);

					if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn)
						{
							mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Call to GetProcAddress(" + intptrModuleHandle.ToString() + ", " + strFunctionName + ") -> Return = " + intptrFunctionAddress.ToString(), 5, 0, false, genmTraceLineColor.cLIGHTVIOLET);
						}
					}
				}
				return intptrFunctionAddress;
			}
			catch (Exception e)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + e.ToString() + "]", 5, 0, true, genmTraceLineColor.cDARK_RED);
					}
				}
				return intptrFunctionAddress;
			}
			finally
			{
				// Trace Exit...
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod(), 5, genmTraceLineColor.cLIGHTVIOLET);
					}
				}
			}
		}
		#endregion

		#region "GetSystemManagementInfo(...)"
		/// <summary>
		/// This Method gets the Windows Management Instrumentation (WMI) Query result for number of processors
		/// for the selected Foxtrot Machine Information enumeration value.
		/// </summary>
		public string GetSystemManagementInfo(genmSystemManagementInfo venmSystemManagementInfo) // cNUM_PROCESSORS, cNUM_LOGICIAL_PROCESSORS, cNUM_CORES)
		{
			string strRetVal = "";
			int intCoreCounter;

			try
			{
				// Example: Besicly, systems are going to different paradigms of hyperthreading.  Each logical processor will behave as a real
				// processor but will dynamically schedule work load.

				// Chart:                         -----WMI Props----     --MSInfo32------
				// Processor Type                 PROCESSORS  CORES      PROCS  COMPL CORE
				// 1 CPU -> 1 CORE(s)  -> 1 TP -> 1           1          1      1	   1
				// 2 CPU(s) (FRONTSIDE) -> 1 TP -> 2           2          2      2	   2
				// 2 CPU(s) (NUMA)      -> 1 TP -> 2           2          2      2       1
				// 2 CPU(s) (NUMA)      -> 2 CP -> 2           4          2      4       2
				// 1 CPU -> 1 CORE(s)  -> 2 TP -> 1           1          1      2 	   1
				// 1 CPU -> 2 CORE(s)  -> 2 TP -> 1           2          1      4       2
				// 2 CPU(s) (FRONTSIDE) -> 1 TP -> 4           2          2      2       2
				// 2 CPU(s) (NUMA)      -> 1 TP -> 4           2          2      4       2

				//Windows Management Instrumentation (WMI) Function:  SELECT * FROM Win32_Processor -> Returns "number of cores"
				switch (venmSystemManagementInfo)
				{
					case genmSystemManagementInfo.cNUM_CORES:

						// Cores are added up across every processor row. For example, two sockets
						// of 4 cores each give "8". A total of zero gives an empty string.
						intCoreCounter = 0;

						ManagementObjectSearcher query3 = new ManagementObjectSearcher("SELECT * FROM Win32_Processor");
						foreach (ManagementObject item in query3.Get())
						{
							intCoreCounter = intCoreCounter + int.Parse(item["NumberOfCores"].ToString());
						}

						if (intCoreCounter > 0)
						{
							strRetVal = intCoreCounter.ToString();
						}
						else
						{
							strRetVal = "";
						}

						break;
					case genmSystemManagementInfo.cNUM_LOGICIAL_PROCESSORS:

						ManagementObjectSearcher query2 = new ManagementObjectSearcher("SELECT * FROM Win32_ComputerSystem");
						foreach (ManagementObject item in query2.Get())
						{
							// When several rows come back the last one wins; Win32_ComputerSystem
							// normally returns a single row.
							strRetVal = item["NumberOfLogicalProcessors"].ToString();
						}

						// When no row was returned, the count seen by the runtime is used instead,
						// so this case is not left empty for that reason.
						if (strRetVal == "")
						{
							// We were unable to get number from the WMI call...
							strRetVal = Environment.ProcessorCount.ToString();
						}

						break;
					case genmSystemManagementInfo.cNUM_PROCESSORS:
						ManagementObjectSearcher query1 = new ManagementObjectSearcher("SELECT * FROM Win32_ComputerSystem");
						foreach (ManagementObject item in query1.Get())
						{
							// There is no fallback for this case; an empty result stays empty.
							strRetVal = item["NumberOfProcessors"].ToString();
						}

						break;
					default:
						strRetVal = "";
						break;
				}

				if (strRetVal != "")
				{
					return strRetVal;
				}
				else
				{
					return "";
				}
			}
			catch (Exception e)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + e.ToString() + "]", 5, 0, true, genmTraceLineColor.cDARK_RED);
					}
				}

				// An exception gives a single space, unlike the empty string for an unknown value,
				// so the two outcomes can be told apart.
				return " ";
			}
			finally
			{
			}
		}
		#endregion

		#region "GetIPDDomDocFromHwnd(...)"
		/// <summary>
		/// This Method gets the Acrobat.DomDocument COM object relative to the provided Windows Regular Application Window handle, with
		/// which it is enabled for Accessibility...
		/// </summary>
		public AcrobatAccessLib.IPDDomDocument GetIPDDomDocFromHwnd(IntPtr intWindowHandle)
		{
			Guid guid = new Guid("{00020400-0000-0000-C000-000000000046}");
			AcrobatAccessLib.IPDDomDocument DomDocument = null;

			try
			{
				// The handle is narrowed to int for this call, and the object comes back only on
				// S_OK; any other result gives null.
				HRESULT hr = AccessibleObjectFromWindow((int)intWindowHandle, OBJID_NATIVEOM, guid.ToByteArray(), ref DomDocument);

				if (hr == HRESULT.S_OK)
				{
					return DomDocument;
				}
				else
				{
					return null;
				}
			}
			catch (Exception e)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + e.ToString() + "]", 5, 0, true, genmTraceLineColor.cDARK_RED);
					}
				}
				return null;
			}
		}
		#endregion

		#region "GetIPDDomNodeFromScreenPoint(...)"
		/// <summary>
		/// This Method gets the underlying AcrobatAccess.IPDDomNode resource given an X and Y
		/// point location from the top, left of the desktop.
		/// </summary>
		public AcrobatAccessLib.IPDDomNode GetIPDDomNodeFromScreenPoint(int intScreenX, int intScreenY)
		{
			IAccessible acc = null;
			try
			{
				POINT pt = new POINT();
				pt.X = intScreenX;
				pt.Y = intScreenY;

				// The child variant filled by this call is cleared right away to release what it
				// holds. The method returns null on every path, whether or not the lookup
				// succeeds.
				HRESULT hr = AccessibleObjectFromPoint(pt, ref acc, out VARIANTARG varChild);
				if (hr == HRESULT.S_OK)
				{
					// A failed clear is only traced; the method still returns null.
					hr = VariantClear(ref varChild);
					if (hr == HRESULT.S_OK)
					{
						if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn)
							{
								mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Call to VariantClear() was SUCCESSFUL.", 5, 0, true, genmTraceLineColor.cDARK_RED);
							}
						}
					}
					else
					{
						if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn)
							{
								mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Call to VariantClear() FAILED.", 5, 0, true, genmTraceLineColor.cDARK_RED);
							}
						}
					}

					return null;
				}
				else
				{
					return null;
				}
			}
			catch (Exception e)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + e.ToString() + "]", 5, 0, true, genmTraceLineColor.cDARK_RED);
					}
				}
				return null;
			}
		}
		#endregion
	}
}
