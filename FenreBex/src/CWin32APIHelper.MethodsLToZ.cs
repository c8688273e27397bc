/*
 * Most methods here wrap a single Win32 window, GDI, library-loading, token or INI call. They
 * catch any exception, write it to the diagnostics trace when mobjDiagnostics is set and tracing
 * is on, and return a default value (false, zero or IntPtr.Zero) instead of throwing. Two methods
 * work with a companion 64-bit executable: one launches it and polls until IsFoxtrot64ExeRunning
 * detects it, and the other exchanges a fixed, ordered sequence of messages with it over a local
 * named pipe. ValidateDSN tests an ODBC connection string by really connecting with it, and
 * UnzipAllFiles and ZipFile copy data between disk and a CZipArchive, returning
 * genmZipUnzipErrorCode values cast to int. State they share comes from fields of the partial
 * class: the diagnostics object and, for the pipe exchange, the stored operating-system bitness.
 */
using System;

using System.Diagnostics;
using System.IO;
using System.IO.Pipes;
using System.Management;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Security.Principal;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Microsoft.Win32.SafeHandles;

using EvlaRo;
using GalvoTra;
using FTTimer;

namespace FenreBex
{
   public partial class CWin32APIHelper
   {
      /// <summary>
      /// Loads a DLL from a full path and returns its module handle, or IntPtr.Zero when the load
      /// fails or an exception is caught; neither case throws, so failure shows only in the trace.
      /// The finally block writes the trace exit line even after the early return below, so enter
      /// and exit lines stay paired.
      /// </summary>
      public IntPtr LoadWin32Library(string strFullDLLFilePath)
      {
         IntPtr ptrReturn = IntPtr.Zero;

         try
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 5, genmTraceLineColor.genmBlue); 
            }

            //LoadLibraryEx
            // Loads the specified module into the address space of the calling process.
            //  The specified module may cause other modules to be loaded.
            ptrReturn = LoadLibraryEx(strFullDLLFilePath, IntPtr.Zero, mkintLOAD_WITH_ALTERED_SEARCH_PATH);
            
            // The call passes a zero reserved handle and the flag field
            // mkintLOAD_WITH_ALTERED_SEARCH_PATH; a zero result means the module was not loaded.
            if (ptrReturn == IntPtr.Zero)
            {
               // The last Win32 error is read at once, before any tracing code runs, because later
               // calls on this thread could replace it.
               int intWinErrorCode = Marshal.GetLastWin32Error();
               
               if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
               {
                  mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                               "Call to LoadLibraryEx(" + strFullDLLFilePath + ") FAILED -> Error "+intWinErrorCode,
                                               5, 0, true, genmTraceLineColor.genmRed, true, false);
               }

               // Returning here still runs the finally block, so the exit trace line is written.
               return System.IntPtr.Zero;
            }
            else
            {
               if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
               {
                  mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                               "Call to LoadLibraryEx(" + strFullDLLFilePath + ") SUCCEEDED -> (hModuleHandle=" + ptrReturn.ToString() +
                                               ")", 5, 0, false, genmTraceLineColor.genmBlue, true, false);
               }
            }
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            5, 0, true, genmTraceLineColor.genmRed, true, false);
            }
         }
         finally
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 5, genmTraceLineColor.genmBlue);
            }
         }

         // Holds the module handle on success; after a caught exception it holds whatever was
         // assigned before the throw, which is IntPtr.Zero if the native call itself threw.
         return ptrReturn;
      }

      /// <summary>
      /// Overload that reorders the native arguments: the privilege name comes first and the
      /// optional system name last, where null asks the local system. The LUID reaches the caller
      /// through the ref parameter, and false comes back on native failure or on any caught
      /// exception.
      /// </summary>
      public bool LookupPrivilegeValue(string strPrivilegeName, ref LUID ptrLUID, string strSystemName = null)
      {
         bool blnReturn = false;

         try
         {
            // The native signature takes the system name first and returns the LUID as out;
            // handing it the ref argument writes straight into the caller's variable.
            blnReturn = LookupPrivilegeValue(strSystemName, strPrivilegeName, out ptrLUID);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                            "Error: [" + objException.ToString() + "]",
                                            5, 0, true, genmTraceLineColor.genmRed, true, false);
            }
         }

         return blnReturn;
      }

      /// <summary>
      /// Moves and resizes hWnd; for a top-level window the coordinates are screen coordinates, for
      /// a child window they are relative to the parent's client area. bRepaint decides whether the
      /// window is repainted after the move. Returns false on failure or on a caught exception.
      /// </summary>
      public bool MoveWindow_API(IntPtr hWnd, int X, int Y, int nWidth, int nHeight, bool bRepaint)
      {
         bool blnReturn = false;

         try
         {
            blnReturn = MoveWindow(hWnd, X, Y, nWidth, nHeight, bRepaint);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                            "Error: [" + objException.ToString() + "]",
                                            5, 0, true, genmTraceLineColor.genmRed, true, false);
            }
         }

         return blnReturn;
      }

      /// <summary>
      /// Opens the access token of the given process with the requested access mask and passes the
      /// token handle back through the ref parameter. When true is returned the caller owns that
      /// handle and must close it; on false the handle should not be used.
      /// </summary>
      public bool OpenProcessTokenAPI(IntPtr ptrProcessHandle, uint uintDesiredAcess, ref IntPtr ptrTokenHandle)
      {
         bool blnReturn = false;

         try
         {
            blnReturn = OpenProcessToken(ptrProcessHandle, uintDesiredAcess, out ptrTokenHandle);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + objException.ToString() + "]",
                                            5, 0, true, genmTraceLineColor.genmRed, true, false);
            }
         }

         return blnReturn;
      }

      /// <summary>
      /// Queues the message for the target window's thread and returns without waiting, so true
      /// only means the message was queued, not handled. The genmWndMsg value is cast to uint, so
      /// the enum's numeric values must be the Win32 message numbers.
      /// </summary>
      public bool PostMessage_API(IntPtr hwndTarget, genmWndMsg venmWndMsg, IntPtr wParam, IntPtr lParam)
      {
         bool blnReturn = false;

         try
         {
            blnReturn = PostMessage(hwndTarget, (uint) venmWndMsg, wParam, lParam);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }
         }

         return blnReturn;
      }

      /// <summary>
      /// Returns the number RegisterWindowMessage assigns to the string; every process that
      /// registers the same string gets the same number, which is how separate processes agree on a
      /// custom message. Zero means failure, whether from the API or from a caught exception.
      /// </summary>
      public uint RegisterWndMsg(string strCustomMessage)
      {
         uint uintReturn = 0;

         try
         {
            uintReturn = RegisterWindowMessage(strCustomMessage);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }
         }

         return uintReturn;
      }

      /// <summary>
      /// Selects a GDI object into the device context and returns the object it replaced. The
      /// caller should keep that handle and select it back before releasing the DC or deleting
      /// hgdiobj. IntPtr.Zero signals failure or a caught exception.
      /// </summary>
      public IntPtr SelectObject_API(IntPtr hDC, IntPtr hgdiobj)
      {
         IntPtr ptrReturn = IntPtr.Zero;

         try
         {
            ptrReturn = SelectObject(hDC, hgdiobj);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }
         }

         return ptrReturn;
      }

      /// <summary>
      /// Moves the mouse cursor to the given screen coordinates; false on failure or on a caught
      /// exception.
      /// </summary>
      public bool SetCursorPos_API(int intScreenX, int intScreenY)
      {
         bool blnReturn = false;

         try
         {
            blnReturn = SetCursorPos(intScreenX, intScreenY);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }
         }

         return blnReturn;
      }

      /// <summary>
      /// Gives keyboard focus to hwndTarget and returns the window that had focus before.
      /// IntPtr.Zero can mean no previous focus window, a failure or a caught exception, and the
      /// result cannot tell these apart.
      /// </summary>
      public IntPtr SetFocus_API(IntPtr hwndTarget)
      {
         IntPtr ptrReturn = IntPtr.Zero;

         try
         {
            ptrReturn = SetFocus(hwndTarget);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }
         }

         return ptrReturn;
      }

      /// <summary>
      /// Asks Windows to bring the window to the foreground; Windows may refuse the request, and
      /// false is returned then.
      /// </summary>
      public bool SetForegroundWindow_API(IntPtr hwndTarget)
      {
         bool blnReturn = false;

         try
         {
            blnReturn = SetForegroundWindow(hwndTarget);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }
         }

         return blnReturn;
      }

      /// <summary>
      /// hWndInsertAfter picks the Z-order position, and venmSetWindowPos is cast to uint as the
      /// native flags, so its values must be the native flag bits. Those flags can also tell the
      /// API to ignore the size or position arguments.
      /// </summary>
      public bool SetWindowPos_API(IntPtr hwndTarget, IntPtr hWndInsertAfter, int intLeft, int intTop, int intWidth,
                                   int intHeight, genmSetWindowPos venmSetWindowPos)
      {
         bool blnReturn = false;

         try
         {
            blnReturn = SetWindowPos(hwndTarget, hWndInsertAfter, intLeft, intTop, intWidth, intHeight,
                                     (uint) venmSetWindowPos);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }
         }

         return blnReturn;
      }

      /// <summary>
      /// ShowWindow's result tells whether the window was visible before the call, not whether the
      /// call succeeded, so false after showing a hidden window is normal. The enum is cast to int
      /// as the show command.
      /// </summary>
      public bool ShowWindow_API(IntPtr hwndTarget, genmShowWindow venmShowWindow)
      {
         bool blnReturn = false;

         try
         {
            blnReturn = ShowWindow(hwndTarget, (int) venmShowWindow);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }
         }

         return blnReturn;
      }

      /// <summary>
      /// Posts the show command to the thread that owns the window and returns without waiting, so
      /// a busy window thread cannot block the caller. Here the result only reports whether the
      /// operation was started.
      /// </summary>
      public bool ShowWindowAsync_API(IntPtr hwndTarget, genmShowWindow venmShowWindow)
      {
         bool blnReturn = false;

         try
         {
            blnReturn = ShowWindowAsync(hwndTarget, (int) venmShowWindow);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }
         }

         return blnReturn;
      }

      /// <summary>
      /// Makes sure the executable in strDirectory is running and passes its window handle back
      /// through hwndFoxtrot64. If it already runs, no new process is started. Otherwise the file
      /// is launched through the shell, and IsFoxtrot64ExeRunning is polled until it succeeds or
      /// the timer passes 10000. Returns false when the folder or file is missing, when the process
      /// is not detected after launch, or on exception.
      /// </summary>
      public bool StartFoxtrot64Exe(string strDirectory, string strArguments, ref IntPtr hwndFoxtrot64)
      {
         string strFullPath = "";
         string strDrive = "";
         string strTrash = "";
         bool blnReturn = false;

         try
         {
            // Only an empty string selects the default folder; a null strDirectory does not match
            // and is passed on to FinishPath unchanged.
            if (strDirectory == "")
            {
               // GetPathElements writes the directory part of the executing assembly's location
               // back into strDirectory; the other parts land in strDrive and strTrash and are not
               // used afterwards.
               GetPathElements(Assembly.GetExecutingAssembly().Location, ref strDirectory, ref strDrive, ref strTrash);
               if (!DirectoryExists(strDirectory))
               {
                  return false;
               }
            }

            // A process that is already running counts as success, and its handle comes from this
            // check, so this branch starts nothing.
            if (IsFoxtrot64ExeRunning(ref hwndFoxtrot64))
            {
               blnReturn = true;
            }
            else
            {
               // FinishPath joins the folder and the fixed file name, and the existence check
               // below runs on that joined path.
               strFullPath = FinishPath(strDirectory, "Foxtrot64.exe");

               if (FileExists(strFullPath))
               {
                  if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                  {
                     mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Use System.Diagnostics.Process to Launch Application -> [" + strFullPath + 
                                                  "] -> strArguments=[" + strArguments + "]",
                                                  1, 0, false, genmTraceLineColor.genmBlack, true, false);
                  }

                  ProcessStartInfo psi = new ProcessStartInfo();
                  Process process = new Process();

                  psi.UseShellExecute = true;
                  psi.Arguments = strArguments;
                  psi.FileName = strFullPath;
                  psi.WindowStyle = ProcessWindowStyle.Normal;

                  process.StartInfo = psi;
                  // Start returns once the process has been created, before it may be ready, which
                  // is why readiness is polled below.
                  process.Start();

                  // objHPT measures the total time since launch, while objHPTPause only supplies
                  // the wait between polls.
                  CHighPerformanceTimer objHPTPause = new CHighPerformanceTimer();
                  CHighPerformanceTimer objHPT = new CHighPerformanceTimer();
                  string strTrash2 = "";

                  objHPT.StartTimer();

                  // The loop ends as soon as IsFoxtrot64ExeRunning returns true or
                  // CalculateElapsedTime exceeds 10000; each failed check waits through Pause(50,
                  // 0) before the next one.
                  while (objHPT.CalculateElapsedTime(false, ref strTrash2) <= 10000)
                  {
                     if (IsFoxtrot64ExeRunning(ref hwndFoxtrot64))
                     {
                        break;
                     }
                     else
                     {
                        objHPTPause.Pause(50, 0);
                     }
                  }

                  // This Pause(1000, 0) runs whether or not the loop found the process, so every
                  // launch waits here once more.
                  objHPT.Pause(1000, 0);

                  // The result depends only on this last check, which also refreshes
                  // hwndFoxtrot64; a process seen in the loop that has exited by now gives false.
                  if (IsFoxtrot64ExeRunning(ref hwndFoxtrot64))
                  {
                     blnReturn = true;
                  }
               }
               else
               {
                  if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                  {
                     mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                                  "WARNING: Foxtrot64.exe does NOT exist -> Failed to LAUNCH Application -> [" + strFullPath + "]",
                                                  1, 0, false, genmTraceLineColor.genmBlack, true, false);
                  }
               }
            }

            return blnReturn;
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmRed, true, false);
            }

            return blnReturn;
         }
      }

      /// <summary>
      /// Sends a start or stop request for the message hook to the companion process over a local
      /// named pipe and returns its answer. The exchange is strictly ordered: write "StartMsgHook",
      /// write the flag as "True" or "False", read a boolean reply, then read a short code into
      /// shrtReturnCode. A failed step stops the sequence, and the method returns what was gathered
      /// so far.
      /// </summary>
      public bool StartMsgHook_64Bit(bool blnStartMsgHook, ref short shrtReturnCode)
      {
         NamedPipeClientStream clientPipe = null;
         bool blnReturn = false;
         string strReceivedMsg = "";

         try
         {
            // Any bitness other than Bit64 returns false here, before any pipe is opened and with
            // shrtReturnCode unchanged.
            if (mvenmOperatingSystemBitness != genmOperatingSystemBitness.Bit64)
            {
               return false;
            }

            if (!blnStartMsgHook)
            {
               // A stop request is refused with return code 4 when GetTotalRunningFoxtrotExes(0)
               // reports more than one, and the pipe is not contacted.
               if (GetTotalRunningFoxtrotExes(0) > 1)
               {
                  shrtReturnCode = 4;
                  return false;
               }
            }

            // "." names the local machine, so the connection stays on this computer; the anonymous
            // impersonation level keeps the server from acting with this client's identity.
            clientPipe = new NamedPipeClientStream(".", "Foxtrot64", PipeDirection.InOut, PipeOptions.None,
                                                   TokenImpersonationLevel.Anonymous);

            // IPCStartPipeConnection makes the connection; if it returns false the whole exchange
            // is skipped and false is returned.
            if (clientPipe != null && IPCStartPipeConnection(clientPipe))
            {
               // The read mode can only be changed once the pipe is connected; message mode makes
               // reads follow the server's message boundaries.
               clientPipe.ReadMode = PipeTransmissionMode.Message;

               if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
               {
                  mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Pipe ('Foxtrot64') -> Successfully CONNECTED!",
                                               1, 0, false, genmTraceLineColor.genmBlack, true, false);
                  mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnStartMsgHook = " + blnStartMsgHook.ToString(),
                                               1, 0, false, genmTraceLineColor.genmBlack, true, false);
               }

               if (IPCWriteMsg(clientPipe, "StartMsgHook", false))
               {
                  if (IPCWriteMsg(clientPipe, blnStartMsgHook.ToString(), false))
                  {
                     if (IPCReadMsg(clientPipe, ref strReceivedMsg, false))
                     {
                        if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                        {
                           mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "strReceivedMsg = '" + strReceivedMsg + "'",
                                                        1, 0, false, genmTraceLineColor.genmBlack, true, false);
                        }

                        // Convert.ToBoolean accepts only "True" or "False", ignoring case and
                        // surrounding white space; any other reply throws FormatException, and the
                        // general catch turns that into a false result.
                        if (Convert.ToBoolean(strReceivedMsg))
                        {
                           blnReturn = true;
                        }
                        else
                        {
                           blnReturn = false;
                        }

                        // The code arrives as a second message. If this read fails, blnReturn
                        // keeps the first reply and shrtReturnCode keeps its incoming value. Text
                        // that is not a number in the short range makes Convert.ToInt16 throw, and
                        // the catch then returns the blnReturn already set.
                        if (IPCReadMsg(clientPipe, ref strReceivedMsg, false))
                        {
                           shrtReturnCode = Convert.ToInt16(strReceivedMsg);

                           if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                           {
                              mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "strReceivedMsg = '" + strReceivedMsg + "'",
                                                           1, 0, false, genmTraceLineColor.genmBlack, true, false);
                           }
                        }
                     }
                  }
               }
            }

            return blnReturn;
         }
         catch (TimeoutException objTimeoutException)
         {
            // A timeout returns blnReturn as set so far, after the trace line.
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                            "TimeoutException -> Unable to open named pipe, 'Foxtrot64' -> Error: [" + objTimeoutException.ToString() + "]",
                                            5, 0, true, genmTraceLineColor.genmRed, true, false);
            }

            return blnReturn;
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + objException.ToString() + "]",
                                            5, 0, true, genmTraceLineColor.genmRed, true, false);
            }

            return blnReturn;
         }
         finally
         {
            // On every path after the pipe was created it is closed here, including the early
            // returns above; only a connected pipe is flushed first.
            if (clientPipe != null)
            {
               if (clientPipe.IsConnected)
               {
                  clientPipe.Flush();
               }
               clientPipe.Close();
               clientPipe = null;
            }
         }
      }

      /// <summary>
      /// Reports whether an ODBC connection string works by connecting with it, and puts diagnostic
      /// text into strSQLError when it does not. Handles are set up in the order ODBC 3 requires:
      /// environment, the version attribute on it, a connection handle, then SQLDriverConnect. Each
      /// failing step collects its error through GetSQLError for that step's handle. On success
      /// strSQLError is an empty string.
      /// </summary>
      public bool ValidateDSN(string strDSN, out string strSQLError)
      {
         bool blnReturn = false;
         short shrtReturnCode = 0;
         IntPtr prtHandleEnvironment = IntPtr.Zero;
         IntPtr prtHandleConnection = IntPtr.Zero;
         // Receives the completed connection string from SQLDriverConnect; the text is not used
         // afterwards, and only its capacity, DEFAULT_RESULT_SIZE, is passed as the limit.
         StringBuilder sbOutConnectionString = new StringBuilder((int) DEFAULT_RESULT_SIZE);
         short shrtOutConnectionLengthPtr = 0;
         string strLocalSQLError = "";
         // Passwords are masked before the string reaches the trace. For example,
         // "DSN=Sales;UID=u;PWD=abc" becomes "DSN=Sales;UID=u;PWD=****"; the match stops at the
         // next semicolon, keeps the key's original case, and a null strDSN is treated as empty
         // here.
         string strTraceDSN = Regex.Replace(strDSN ?? "", @"(PWD|PASSWORD)\s*=\s*[^;]*", "$1=****", RegexOptions.IgnoreCase);

         try
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "strDSN = [" + strTraceDSN + "]",
                                            0, 0, false, genmTraceLineColor.genmBlack, true, false);
            }

            // The environment handle has no parent, so IntPtr.Zero (the initial value of
            // prtHandleEnvironment) is passed as the input handle.
            shrtReturnCode = SQLAllocHandle(SQL_HANDLE_ENV, prtHandleEnvironment, out prtHandleEnvironment);
            if (SQL_SUCCESS == shrtReturnCode)
            {
               if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
               {
                  mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                               "Call to SQLAllocHandle(SQL_HANDLE_ENV) -> Succeeded -> handleEnvironment = " + prtHandleEnvironment.ToString(),
                                               0, 0, false, genmTraceLineColor.genmBlack, true, false);
               }

               // ODBC 3 requires the version attribute to be set on the environment before a
               // connection handle can be allocated from it.
               shrtReturnCode = SQLSetEnvAttr(prtHandleEnvironment, SQL_ATTR_ODBC_VERSION, (IntPtr) SQL_OV_ODBC3, 0);
               if (SQL_SUCCESS == shrtReturnCode)
               {
                  if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                  {
                     mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                                  "Call to SQLSetEnvAttr(SQL_OV_ODBC3) -> Succeeded -> Set to use ODBC 3 Standards",
                                                  0, 0, false, genmTraceLineColor.genmBlack, true, false);
                  }

                  // The connection handle is a child of the environment just configured. A null
                  // strDSN gets through these allocations and then throws at strDSN.Length in the
                  // connect call, ending in the catch with false and an empty strSQLError.
                  shrtReturnCode = SQLAllocHandle(SQL_HANDLE_DBC, prtHandleEnvironment, out prtHandleConnection);
                  if (SQL_SUCCESS == shrtReturnCode)
                  {
                     if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                     {
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                                     "Call to SQLAllocHandle(SQL_HANDLE_DBC) -> Succeeded -> handleConnection = " + prtHandleConnection.ToString(),
                                                     0, 0, false, genmTraceLineColor.genmBlack, true, false);
                     }

                     // With SQL_DRIVER_NOPROMPT, no dialog is shown for missing details; the
                     // connection simply fails. SQL_SUCCESS and SQL_SUCCESS_WITH_INFO both
                     // count as valid.
                     shrtReturnCode = SQLDriverConnect(prtHandleConnection, IntPtr.Zero, strDSN, (short) strDSN.Length,
                                                       sbOutConnectionString, DEFAULT_RESULT_SIZE,
                                                       out shrtOutConnectionLengthPtr, SQL_DRIVER_NOPROMPT);

                     if (shrtReturnCode == SQL_SUCCESS || shrtReturnCode == SQL_SUCCESS_WITH_INFO)
                     {
                        if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                        {
                           mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                                        "Call to SQLDriverConnect(DSN='" + strTraceDSN + "') -> Succeeded -> Return = " + shrtReturnCode.ToString(),
                                                        0, 0, false, genmTraceLineColor.genmBlack, true, false);
                        }

                        blnReturn = true;
                     }
                     else
                     {
                        if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                        {
                           mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                                        "Call to SQLDriverConnect('" + strTraceDSN + "') -> FAILED -> returned -> " + shrtReturnCode.ToString(),
                                                        1, 0, false, genmTraceLineColor.genmBlack, true, false);
                        }

                        // Diagnostics are read from the connection handle, since the failed
                        // connect was made on it.
                        GetSQLError(SQL_HANDLE_DBC, prtHandleConnection, "Call to SQLDriverConnect('" + strDSN + "') FAILED", out strLocalSQLError);
                     }
                  }
                  else
                  {
                     if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                     {
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                                     "Call to SQLAllocHandle(SQL_HANDLE_DBC) -> FAILED -> returned -> " + shrtReturnCode.ToString(),
                                                     1, 0, false, genmTraceLineColor.genmBlack, true, false);
                     }

                     GetSQLError(SQL_HANDLE_DBC, prtHandleConnection, "Call to SQLAllocHandle(SQL_HANDLE_DBC) FAILED", out strLocalSQLError);
                  }
               }
               else
               {
                  if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                  {
                     mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                                  "Call to SQLSetEnvAttr(SQL_OV_ODBC3) -> FAILED -> returned -> " + shrtReturnCode.ToString(),
                                                  1, 0, false, genmTraceLineColor.genmBlack, true, false);
                  }

                  // Errors from setting the version are read from the environment handle that the
                  // attribute was set on.
                  GetSQLError(SQL_HANDLE_ENV, prtHandleEnvironment, "Call to SQLSetEnvAttr(SQL_OV_ODBC3) FAILED", out strLocalSQLError);
               }
            }
            else
            {
               if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
               {
                  mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                               "Call to SQLAllocHandle(SQL_HANDLE_ENV) -> FAILED -> returned -> " + shrtReturnCode.ToString(),
                                               1, 0, false, genmTraceLineColor.genmBlack, true, false);
               }

               GetSQLError(SQL_HANDLE_ENV, prtHandleEnvironment, "Call to SQLAllocHandle(SQL_HANDLE_ENV) FAILED", out strLocalSQLError);
            }

            // Reached on every path that did not throw; strLocalSQLError stays empty unless a
            // GetSQLError call filled it.
            strSQLError = strLocalSQLError.ToString();

            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Exit Function and Return -> " + blnReturn.ToString(),
                                            0, 0, false, genmTraceLineColor.genmBlack, true, false);
            }

            return blnReturn;
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }

            // As an out parameter, strSQLError must be assigned before leaving; it gets whatever
            // GetSQLError produced before the exception, or an empty string.
            strSQLError = strLocalSQLError.ToString();
            return false;
         }
         finally
         {
            // Cleanup
            shrtReturnCode = SQLDisconnect(prtHandleConnection);
            // The connection handle is freed before its parent environment handle, as ODBC
            // requires; the return codes of these cleanup calls are not checked.
            shrtReturnCode = SQLFreeHandle(SQL_HANDLE_DBC, prtHandleConnection);
            shrtReturnCode = SQLFreeHandle(SQL_HANDLE_ENV, prtHandleEnvironment);
         }
      }

      /// <summary>
      /// IsWindow tells whether the handle currently identifies an existing window; Windows can
      /// reuse a handle after its window is destroyed, so true does not prove it is the same
      /// window.
      /// </summary>
      public bool WindowExists(IntPtr hwndTarget)
      {
         bool blnReturn = false;

         try
         {
            blnReturn = IsWindow(hwndTarget);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }
         }

         return blnReturn;
      }

      /// <summary>
      /// IsWindowVisible is true only when the window and all its parents have the visible style; a
      /// window that counts as visible can still be covered or off screen.
      /// </summary>
      public bool WindowIsVisible(IntPtr hwndTarget)
      {
         bool blnReturn = false;

         try
         {
            blnReturn = IsWindowVisible(hwndTarget);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }
         }

         return blnReturn;
      }

      /// <summary>
      /// Writes strValue under strKey in strSection of the INI file. In the native call a null key
      /// removes the whole section and a null value removes the key. False comes back on API
      /// failure or on a caught exception.
      /// </summary>
      public bool WritePrivateProfileStr(string strSection, string strKey, string strValue, string strFullIniFilePath)
      {
         try
         {
            return WritePrivateProfileString(strSection, strKey, strValue, strFullIniFilePath);
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                            " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }

            return false;
         }
      }

      /// <summary>
      /// Wraps a raw registry handle in a SafeRegistryHandle by calling its non-public (IntPtr,
      /// bool) constructor through reflection, with the type looked up in the assembly that defines
      /// SafeHandle. Passing true gives ownership to the new object, so the handle is closed when
      /// it is disposed or finalized, and the caller must not close it again. Every exception is
      /// swallowed, so a missing type or constructor gives null.
      /// </summary>
      private static SafeHandle CreateRegistrySafeHandle(IntPtr hregHandle)
      {
         SafeHandle objReturn = null;

         try
         {
            objReturn = (SafeHandle) Activator.CreateInstance(typeof (SafeHandle).Assembly.
                                                                 GetType("Microsoft.Win32.SafeHandles.SafeRegistryHandle"),
                                                              BindingFlags.NonPublic | BindingFlags.Instance, null,
                                                              new object[] {hregHandle, true}, null);
         }
         catch (Exception)
         {
         }

         return objReturn;
      }

      /// <summary>
      /// Extracts every entry of the archive under strExportPath, recreating entry folders, and
      /// returns a genmZipUnzipErrorCode cast to int. Entries whose resolved path leaves
      /// strExportPath are skipped. Existing files are deleted, skipped or reported according to
      /// enmDuplicates; a reported duplicate or a folder that cannot be created stops extraction at
      /// once, leaving earlier files in place. Exceptions are mapped by message or inner exception
      /// type.
      /// </summary>
      public int UnzipAllFiles(string strZipFile, string strExportPath, genmZipDuplicatesMode enmDuplicates = genmZipDuplicatesMode.genmDeleteDuplicates)
      {
         genmZipUnzipErrorCode enmReturn = genmZipUnzipErrorCode.genmUnknownError;
         string strDirPath;
         string strTargetPath;
         string strBasePath;
         Stream inputStream;

         // Check if file Exists
         if (!File.Exists(strZipFile))
         {
            // A missing archive is reported before any attempt to open it; this check sits outside
            // the try.
            return (int)genmZipUnzipErrorCode.genmFileDoesNotExistError;
         }

         try
         {
            // FileShare.None keeps other handles off the archive while it is read, and the using
            // block disposes it on every exit, including the early returns inside the loop.
            using (CZipArchive objZipFilename = CZipArchive.OpenOnFile(strZipFile, FileMode.Open, FileAccess.Read, FileShare.None, false))
            {
               // The trailing separator makes the prefix check exact: with "C:\Out" the base is
               // "C:\Out\", so a sibling such as "C:\Output\a.txt" does not count as inside.
               strBasePath = Path.GetFullPath(strExportPath + "\\");

               // Unzip all files
               foreach (string strFileNames in objZipFilename.FileNames)
               {
                  bool blnSkipFile = false;

                  // GetFullPath resolves ".." segments, so an entry "..\x.txt" under "C:\Out"
                  // becomes "C:\x.txt", fails the prefix check and is skipped instead of being
                  // written outside the export folder.
                  strTargetPath = Path.GetFullPath(strExportPath + "\\" + strFileNames);
                  if (!strTargetPath.StartsWith(strBasePath, StringComparison.OrdinalIgnoreCase))
                  {
                     if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                     {
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                                     "Zip entry [" + strFileNames + "] lies outside of [" + strBasePath + "] -> Skipped",
                                                     1, 0, false, genmTraceLineColor.genmBlack, true, false);
                     }
                     continue;
                  }

                  // The parent folder is created even for folder entries: an entry "sub/" resolves
                  // to "C:\Out\sub\", whose directory "C:\Out\sub" is created here, so empty
                  // folders from the archive appear on disk.
                  strDirPath = Path.GetDirectoryName(strTargetPath);
                  if (!Directory.Exists(strDirPath))
                  {
                     try
                     {
                        Directory.CreateDirectory(strDirPath);
                     }
                     catch
                     {
                        // One folder that cannot be created ends the whole extraction with
                        // genmCreateDirectoryError.
                        return (int)genmZipUnzipErrorCode.genmCreateDirectoryError;
                     }
                  }

                  CZipArchive.ZipFileInfo objFile = objZipFilename.GetFile(strFileNames);
                  // Folder entries carry no file data, so they are marked to skip the copy step.
                  if (objFile.FolderFlag)
                  {
                     blnSkipFile = true;
                  }

                  // File.Exists is false for directories, so duplicate handling below only ever
                  // applies to file entries.
                  if (System.IO.File.Exists(strTargetPath))
                  {
                     switch (enmDuplicates)
                     {
                        case genmZipDuplicatesMode.genmDeleteDuplicates:
                           // A mode not listed in this switch leaves blnSkipFile false, and the
                           // FileMode.Create open below then overwrites the existing file.
                           File.Delete(strTargetPath);
                           break;
                        case genmZipDuplicatesMode.genmSkipDuplicateFile:
                           blnSkipFile = true;
                           break;
                        case genmZipDuplicatesMode.genmReportDuplicateFileError:
                           // Returns at the first duplicate; entries extracted before it stay on
                           // disk.
                           enmReturn = genmZipUnzipErrorCode.genmReportDuplicateFileError;
                           return (int)enmReturn;
                     }
                  }

                  if (!blnSkipFile)
                  {
                     // FileMode.Create truncates any existing target, so the copy always starts
                     // from an empty file.
                     using (System.IO.FileStream fileStream = System.IO.File.Open(strTargetPath, System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite))
                     {
                        using (inputStream = objFile.GetStream(System.IO.FileMode.Open, System.IO.FileAccess.Read))
                        {
                           var buffer = new byte[1024];
                           int bytesRead;
                           // Entry data is copied in 1024-byte chunks until Read returns 0, so the
                           // last chunk may be shorter.
                           while ((bytesRead = inputStream.Read(buffer, 0, 1024)) > 0)
                           {
                              fileStream.Write(buffer,
                                     0,
                                     bytesRead);
                           }
                        }
                     }
                  }
               }

               enmReturn = genmZipUnzipErrorCode.genmSuccess;
            }
         }
         catch (Exception objException)
         {
            // The message text is compared exactly; other failures are classified by the type of
            // their inner exception.
            if (objException.Message.Equals("Error Invoking CZipArchive"))
            {
               enmReturn = genmZipUnzipErrorCode.genmErrorCZipArchive;
               return (int)enmReturn;
            }
            else if (objException.InnerException is FileFormatException)
            {
               enmReturn = genmZipUnzipErrorCode.genmFileFormatError;
               return (int)enmReturn;
            }
            else if (objException.InnerException is NotSupportedException)
            {
               enmReturn = genmZipUnzipErrorCode.genmNotSupportedError;
               return (int)enmReturn;
            }
            else
            {
               // Only this unclassified branch writes a trace line; the three codes above return
               // without one.
               enmReturn = genmZipUnzipErrorCode.genmUnknownError;
               if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
               {
                  mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                               " -> Error: [" + objException.ToString() + "]",
                                               1, 0, true, genmTraceLineColor.genmBlack, true, false);
               }
            }
         }
         // genmSuccess is set inside the using block, so an exception while disposing the archive
         // would reach the catch and replace it.
         return (int)enmReturn;
      }


      /// <summary>
      /// Adds one file to the archive at strZipFilepath, creating the archive and its folder when
      /// needed. The source is read from the folder part of strDirectory joined with strFilepath,
      /// and strFilepath also becomes the entry name. When an entry of that name exists,
      /// venmDuplicates decides whether it is replaced, kept with genmSuccess, or reported.
      /// blnOverwrite set to true starts from an empty archive.
      /// </summary>
      public int ZipFile(string strZipFilepath, string strDirectory, string strFilepath, bool blnOverwrite = false, genmZipDuplicatesMode venmDuplicates = genmZipDuplicatesMode.genmReportDuplicateFileError)
      {
         genmZipUnzipErrorCode enmReturn = genmZipUnzipErrorCode.genmUnknownError;
         string strPath;
         FileMode enmFileMode;
         CZipArchive.ZipFileInfo objFile;
         bool blnFileFound = false;

         // Check if the source file exists
         strPath = Path.GetDirectoryName(strDirectory);
         // Path.GetDirectoryName drops the last element: "C:\Data\" gives "C:\Data", but "C:\Data"
         // gives "C:\", so the folder argument needs a trailing separator to be used as given. An
         // empty strFilepath is rejected here.
         if (strFilepath == "" || !File.Exists(strPath + "\\" + strFilepath))
         {
            return (int)genmZipUnzipErrorCode.genmFileDoesNotExistError;
         }

         // check if zip file is valid format
         if (Path.GetExtension(strZipFilepath) != ".zip")
         {
            // The extension comparison is exact and case-sensitive, so "a.ZIP" is rejected with
            // genmIncorrectFileFormat.
            return (int)genmZipUnzipErrorCode.genmIncorrectFileFormat;
         }

         try
         {
            if (blnOverwrite)
            {
               // FileMode.Create truncates an existing archive and discards its entries;
               // OpenOrCreate keeps them, and the new entry is added next to them.
               enmFileMode = FileMode.Create;
            }
            else
            {
               enmFileMode = FileMode.OpenOrCreate;
            }

            // The archive's folder is created first, because opening a file in a missing folder
            // fails.
            if (!Directory.Exists(Path.GetDirectoryName(strZipFilepath)))
            {
               Directory.CreateDirectory(Path.GetDirectoryName(strZipFilepath));
            }

            using (CZipArchive objZipFilename = CZipArchive.OpenOnFile(strZipFilepath, enmFileMode, System.IO.FileAccess.ReadWrite, FileShare.None, false))
            {
               // Check if file exists in zip file
               blnFileFound = false;
               // Names are compared with ==, which is case-sensitive, so "Report.txt" and
               // "report.txt" count as different entries.
               foreach (CZipArchive.ZipFileInfo objZipfileInfo in objZipFilename.Files)
               {
                  // Check if file exists
                  if (objZipfileInfo.Name == strFilepath)
                  {
                     blnFileFound = true;
                     break;
                  }
               }

               if (blnFileFound)
               {
                  if (venmDuplicates == genmZipDuplicatesMode.genmDeleteDuplicates)
                  {
                     // The old entry is removed so that AddFile below creates a fresh one under
                     // the same name.
                     objZipFilename.DeleteFile(strFilepath);
                  }
                  else if (venmDuplicates == genmZipDuplicatesMode.genmSkipDuplicateFile)
                  {
                     // The existing entry is left unchanged, and the call still reports success.
                     return (int)genmZipUnzipErrorCode.genmSuccess;
                  }
                  else if (venmDuplicates == genmZipDuplicatesMode.genmReportDuplicateFileError)
                  {
                     return (int)genmZipUnzipErrorCode.genmReportDuplicateFileError;
                  }
               }

               // The entry is created with Deflate compression at normal level and filled through
               // the stream opened below.
               objFile = objZipFilename.AddFile(strFilepath, CZipArchive.CompressionMethodEnum.Deflated, CZipArchive.DeflateOptionEnum.Normal);

               // The source is only read, so it is opened with Read access and shares write
               // access with other processes that hold it open.
               using (System.IO.FileStream fileStream = System.IO.File.Open(strPath + "\\" + strFilepath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite))
               {
                  using (Stream outputStream = objFile.GetStream(FileMode.Open, System.IO.FileAccess.ReadWrite))
                  {
                     var buffer = new byte[1024];
                     int bytesRead;
                     int totalBytesRead = 0;
                     while ((bytesRead = fileStream.Read(buffer, 0, 1024)) > 0)
                     {
                        outputStream.Write(buffer, 0, bytesRead);

                        totalBytesRead += bytesRead;
                        // A flush happens once at least 78000 bytes have been written since the
                        // last one. With full 1024-byte reads that is after 77 reads, since 76
                        // give 77824 and 77 give 78848. The counter then resets to zero rather
                        // than dropping by 78000.
                        if (totalBytesRead >= 78000)
                        {
                           outputStream.Flush();
                           totalBytesRead = 0;
                        }
                     }
                  }
                  // Success is recorded only after the entry stream has been disposed, so a
                  // failure while finishing the entry goes to the catch instead.
                  enmReturn = genmZipUnzipErrorCode.genmSuccess;
               }
            }
         }
         catch (Exception objException)
         {
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
               mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                                            " -> Error: [" + objException.ToString() + "]",
                                            1, 0, true, genmTraceLineColor.genmBlack, true, false);
            }

            // Every exception here, including one from opening or creating the archive, becomes
            // genmUnknownError.
            enmReturn = genmZipUnzipErrorCode.genmUnknownError;
         }

         return (int)enmReturn;
      }
   }
}
