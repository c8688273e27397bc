/*
 * Wraps a set of Win32, registry, file, ODBC and accessibility calls in methods that catch
 * exceptions and return a neutral value such as false, IntPtr.Zero, null or an empty string
 * instead of throwing. When the shared mobjDiagnostics tracer exists and tracing is on, the
 * exception text is written to it. The registry methods get the native handle of a .NET
 * RegistryKey through the FieldInfo from GetHkeyField, then call the Win32 functions with the
 * 64-bit view flag. FileExists_64Bit talks to a helper over a local pipe through the IPC helpers:
 * it writes a command word and then a path, and reads back a result and then an error message.
 * EnableCloseButton edits a window's system menu in place, and ExecuteSQLStatement walks the ODBC
 * handle chain from environment to statement and frees it in reverse. A memory DC from
 * CreateCompatibleDC_API is released through DeleteDC_API, and GDI objects are released through
 * DeleteObject_API.
 */
using Accessibility;
using FTTimer;
using FenreBex.StructTypes;
using Microsoft.Win32;
using System;
using System.Drawing.Imaging;
using System.IO;
using System.IO.Pipes;
using System.Linq;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using System.Security.Principal;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using EvlaRo;
using GalvoTra;
using MSExcel = Microsoft.Office.Interop.Excel;

namespace FenreBex
{
    public partial class CWin32APIHelper
    {
        /// <summary>
        /// Creates a memory DC compatible with the passed device context.
        /// </summary>
        /// <param name="hDC"></param>
        /// <returns>IntPtr</returns>
        public IntPtr CreateCompatibleDC_API(IntPtr hDC)
        {
            // Starts as IntPtr.Zero, which is also what CreateCompatibleDC gives on failure, so a
            // caller checks for a zero handle whether the API failed or the call threw.
            IntPtr intptrReturnVal = IntPtr.Zero;

            try
            {
                // The memory DC belongs to the caller, who frees it with DeleteDC_API. It is
                // created with a one-by-one monochrome bitmap selected, so drawing onto it needs a
                // bitmap of the wanted size selected in first.
                intptrReturnVal = CreateCompatibleDC(hDC);
                return intptrReturnVal;
            }
            catch (Exception ex)
            {
                // Tracing needs both a tracer object and IsTraceOn. With either missing, the
                // exception is dropped silently and only the return value signals failure. This
                // guard recurs throughout the file.
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    // ex.ToString() puts the exception type, message and stack trace into the
                    // trace line, not only the message.
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        1, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsError);
                }

                // The assignment in the try never completed, so this is still IntPtr.Zero.
                return intptrReturnVal;
            }
        }

        /// <summary>
        /// Returns true only when RegOpenKeyEx returns 0; any failure, including an exception while
        /// reading the private handle field by reflection, yields false.
        /// </summary>
        public bool SubKeyExists64Bit(string Key, Microsoft.Win32.RegistryHive RemoteBaseKey = Microsoft.Win32.RegistryHive.LocalMachine)
        {
            // Need to allow the function to work on both 64-bit and 32-bit systems
            System.Reflection.FieldInfo fieldInfo = GetHkeyField();
            bool blnSubKeyExists;
            // Receives the handle RegOpenKeyEx opens; only the call's return code decides the
            // result.
            IntPtr intptrKey = IntPtr.Zero;

            blnSubKeyExists = false;

            // The hive is opened with OpenRemoteBaseKey using this machine's own name, which gives
            // a RegistryKey whose native handle the reflected field exposes. A failure to open it
            // throws inside this try and becomes false in the catch.
            try
            {
                // Open the remote base key
                RegistryKey rkRemoteBaseKey = RegistryKey.OpenRemoteBaseKey(RemoteBaseKey, Environment.MachineName);

                // Access mask 257 combines KEY_QUERY_VALUE (1) with KEY_WOW64_64KEY (256), so a
                // 32-bit process looks in the 64-bit view instead of the redirected WOW6432Node
                // view. The opened key handle is not closed here.
                if (RegOpenKeyEx(((SafeHandle)fieldInfo.GetValue(rkRemoteBaseKey)).DangerousGetHandle(), Key, 0, 257, out intptrKey) == 0)
                {
                    // Zero means the key could be opened for querying in the 64-bit view. A key
                    // that exists but refuses that access also gives a nonzero code, so it reads
                    // as absent.
                    blnSubKeyExists = true;
                }

                return blnSubKeyExists;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        1, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsError);
                }

                // Any exception, such as a failed hive open or a FieldInfo that does not fit
                // RegistryKey, ends here with false, the same answer as a missing key.
                return blnSubKeyExists;
            }
        }
        /// <summary>
        /// Returns false on any failure; exceptions are logged and swallowed, and the outcome is
        /// always traced before exit when tracing is on.
        /// </summary>
        public bool Delete64BitSubKey(string Key, Microsoft.Win32.RegistryHive RemoteBaseKey = Microsoft.Win32.RegistryHive.LocalMachine)
        {
            // The entry line is written first so that the enter and exit lines written at the end
            // bracket the whole attempt, including the reflection and the native call.
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
                mobjDiagnostics.AddTraceEnter(
                    System.Reflection.MethodInfo.GetCurrentMethod(), 
                    0, 
                    genmTraceLineColor.DiagnosticsEnterExit);
            }

            // Need to allow the function to work on both 64-bit and 32-bit systems
            System.Reflection.FieldInfo fieldInfo = GetHkeyField();
            // Only a zero return from RegDeleteKeyEx sets this. The catch leaves it false, so the
            // outcome trace and the return value below treat an exception like an API failure.
            bool Success = false;

            // The hive is opened on this machine through OpenRemoteBaseKey, so the handle handed
            // to RegDeleteKeyEx is a native hive handle and the path in Key is relative to that
            // hive.
            try
            {
                // Open the remote base key
                RegistryKey rkRemoteBaseKey = RegistryKey.OpenRemoteBaseKey(RemoteBaseKey, Environment.MachineName);

                // The 256u is KEY_WOW64_64KEY, so the delete targets the 64-bit registry view even
                // from a 32-bit process. A nonzero return (key missing, has subkeys, access
                // denied) leaves Success false.
                if (RegDeleteKeyEx(((SafeHandle)fieldInfo.GetValue(rkRemoteBaseKey)).DangerousGetHandle(), Key, 256u, 0) == 0)
                {
                    // RegDeleteKeyEx removes only a key with no subkeys, so a whole tree has to be
                    // deleted leaf first, with one call per key.
                    Success = true;
                }
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        1, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsError);
                }
            }

            // Neither the try nor the catch returns early, so this block runs after success, API
            // failure and exception alike. It writes exactly one outcome line followed by the exit
            // line.
            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
            {
                if (Success == false)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        "Failed to Delete 64Bit Registry Key", 
                        0, 
                        0, 
                        false,
                        genmTraceLineColor.DiagnosticsRegularDeclaration);
                }
                else
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        "Successfully Deleted 64Bit Registry Key", 
                        0, 
                        0, 
                        false,
                        genmTraceLineColor.DiagnosticsRegularDeclaration);
                }

                mobjDiagnostics.AddTraceExit(
                    System.Reflection.MethodInfo.GetCurrentMethod(), 
                    0, 
                    genmTraceLineColor.DiagnosticsEnterExit);
            }

            return Success;
        }
        /// <summary>
        /// Frees a memory DC such as one from CreateCompatibleDC_API, returning the API's success
        /// flag, or false if the call throws. Objects selected into the DC are not freed with it;
        /// they go through DeleteObject_API once selected out.
        /// </summary>
        public bool DeleteDC_API(IntPtr hDC)
        {
            bool blnReturnVal = false;

            try
            {
                blnReturnVal = DeleteDC(hDC);
                return blnReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        1, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsError);
                }

                return blnReturnVal;
            }
        }
        /// <summary>
        /// Frees a GDI object such as a bitmap, brush or pen and returns the API's result, or false
        /// when the call throws. Under the GDI rules an object is not deleted while still selected
        /// into a DC, so it is selected out or its DC deleted first.
        /// </summary>
        public bool DeleteObject_API(IntPtr hObject)
        {
            bool blnReturnVal = false;

            try
            {
                blnReturnVal = DeleteObject(hObject);
                return blnReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        1, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsError);
                }

                return blnReturnVal;
            }
        }
        /// <summary>
        /// Directory.Exists reports false rather than throwing for a null, empty or malformed path
        /// and for one the process cannot read. False therefore covers those cases as well as a
        /// missing directory, and a path naming a file also gives false.
        /// </summary>
        public bool DirectoryExists(string strDirectory)
        {
            bool blnReturnVal = false;

            try
            {
                blnReturnVal = System.IO.Directory.Exists(strDirectory);
                return blnReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        1, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsError);
                }

                return blnReturnVal;
            }
        }
        /// <summary>
        /// Passes the flags and reason code unchanged to ExitWindowsEx. A true result only means
        /// the logoff, shutdown or restart was started, since the API returns before it finishes.
        /// Shutdown and restart also need the shutdown privilege enabled in the process token,
        /// which this method leaves to the caller.
        /// </summary>
        public bool ExitWindowsExAPI(uint uintShutdownType, uint uintShutdownReason)
        {
            bool blnReturnVal = false;

            try
            {
                blnReturnVal = ExitWindowsEx(uintShutdownType, uintShutdownReason);
                return blnReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    // This catch traces at level 5 with the fatal-error colour, as the process-
                    // and window-level wrappers further down do, while the DC and file helpers use
                    // level 1 error lines.
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        "Error: [" + ex.ToString() + "]", 
                        5, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsFatalError);
                }

                return blnReturnVal;
            }
        }
        /// <summary>
        /// File.Exists gives false for a directory path, for null or empty input, for malformed
        /// paths and where permission is lacking, so false does not always mean that no such file
        /// exists.
        /// </summary>
        public bool FileExists(string strFullPath)
        {
            bool blnReturnVal = false;

            try
            {
                blnReturnVal = System.IO.File.Exists(strFullPath);
                return blnReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        1, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsError);
                }

                return blnReturnVal;
            }
        }
        /// <summary>
        /// Asks the 64-bit helper over the "Foxtrot64" pipe whether a path exists, for paths a
        /// 32-bit process would see redirected. An empty path returns false without opening the
        /// pipe; any pipe failure also returns false, so false does not distinguish "missing" from
        /// "unreachable".
        /// </summary>
        public bool FileExists_64Bit(string strFullPath, ref string strExceptionError, bool blnForceDiagnostics = false)
        {
            // Declared outside the try so the finally can flush and close whatever stream was
            // created, on every exit.
            NamedPipeClientStream npClient = null;
            bool blnReturnVal = false;

            // Cleared at once, so a stale message left in the caller's variable never survives,
            // whichever path returns.
            strExceptionError = "";
            // Holds the first reply, then is reused for the second.
            string strReceivedMsg = "";

            try
            {
                // Only the exact empty string is screened; a path made of spaces goes to the
                // helper as written.
                if (strFullPath == "")
                {
                    // The finally still runs here, but it finds npClient null, so nothing is
                    // flushed or closed.
                    return blnReturnVal;
                }

                // Open Named Pipe (Named: 'Foxtrot64', as a Cleint)
                npClient = new NamedPipeClientStream(
                    ".", 
                    "Foxtrot64", 
                    PipeDirection.InOut, 
                    PipeOptions.None, 
                    TokenImpersonationLevel.Anonymous);

                // Connect Named Pipe (Named: 'Foxtrot64', as a Cleint)
                if (npClient != null && IPCStartPipeConnection(npClient))
                {
                    // Message mode makes each read return one whole message written by the helper,
                    // which the request/response protocol below depends on.
                    npClient.ReadMode = PipeTransmissionMode.Message;

                    // The connection and path lines are written only when LogHookedMsgs or the
                    // caller's force flag is set, so with plain tracing on these per-call details
                    // stay out of the trace.
                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    {
                        if (mobjDiagnostics.LogHookedMsgs || blnForceDiagnostics)
                        {
                            mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                "Pipe ('Foxtrot64') -> Successfully CONNECTED!",
                                1,
                                0,
                                false,
                                genmTraceLineColor.DiagnosticsStandard);

                            // The path is logged verbatim between quotes, so leading or trailing
                            // spaces stay visible.
                            mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                "strFullPath => '" + strFullPath + "'",
                                1,
                                0,
                                false,
                                genmTraceLineColor.DiagnosticsStandard);
                        }
                    }

                    // Write Messages
                    if (IPCWriteMsg(npClient, "FileExists", blnForceDiagnostics) &&
                        IPCWriteMsg(npClient, strFullPath, blnForceDiagnostics))
                    {
                        // Read Messages
                        if (IPCReadMsg(npClient, ref strReceivedMsg, blnForceDiagnostics))
                        {
                            // Reaching this point means the command word and the path were written
                            // in that order and the first reply arrived. If the first write
                            // returns false, && skips the second, and if either write fails
                            // nothing is read and false is returned.
                            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                            {
                                if (mobjDiagnostics.LogHookedMsgs || blnForceDiagnostics)
                                {
                                    mobjDiagnostics.AddTraceItem(
                                        System.Reflection.MethodInfo.GetCurrentMethod(),
                                        "strReceivedMsg = '" + strReceivedMsg + "'",
                                        1,
                                        0,
                                        false,
                                        genmTraceLineColor.DiagnosticsStandard);
                                }
                            }

                            // Only a case-insensitive "TRUE" counts as existing; any other reply,
                            // including an empty one, is treated as false.
                            if (strReceivedMsg.ToUpper() == "TRUE")
                            {
                                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                                {
                                    if (mobjDiagnostics.LogHookedMsgs || blnForceDiagnostics)
                                    {
                                        mobjDiagnostics.AddTraceItem(
                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                            "Foxtrot64.CWin64Helper.FileExists() -> Returned True",
                                            5,
                                            0,
                                            false,
                                            genmTraceLineColor.DiagnosticsStandard);
                                    }
                                }

                                // The result is fixed before the second read, so failing to read
                                // the error text afterwards does not undo it.
                                blnReturnVal = true;
                            }
                            else
                            {
                                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                                {
                                    if (mobjDiagnostics.LogHookedMsgs || blnForceDiagnostics)
                                    {
                                        mobjDiagnostics.AddTraceItem(
                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                            "Foxtrot64.CWin64Helper.FileExists() -> Returned False",
                                            5,
                                            0,
                                            false,
                                            genmTraceLineColor.DiagnosticsStandard);
                                    }
                                }

                                // Also reached for a reply such as "1" or "yes", which the
                                // comparison does not accept.
                                blnReturnVal = false;
                            }

                            // Read Exception Error 
                            if (IPCReadMsg(npClient, ref strReceivedMsg, blnForceDiagnostics))
                            {
                                // Set only when the second read succeeds. Otherwise it stays the
                                // empty string assigned at the start, even when the first reply
                                // said the path exists.
                                strExceptionError = strReceivedMsg;

                                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                                {
                                    if (mobjDiagnostics.LogHookedMsgs || blnForceDiagnostics)
                                    {
                                        mobjDiagnostics.AddTraceItem(
                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                            "Foxtrot64.CWin64Helper.FileExists() -> Returned strExceptionError -> '" + strExceptionError + "'",
                                            5,
                                            0,
                                            false,
                                            genmTraceLineColor.DiagnosticsStandard);
                                    }
                                }
                            }
                        }
                    }
                }

                // False here covers a failed connect, a failed write and a failed first read, as
                // well as the helper answering that the path is absent.
                return blnReturnVal;
            }
            catch (TimeoutException Timeout)
            {
                // A TimeoutException has its own catch only to log a pipe-specific message; the
                // result is the same false as for any other failure.
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    if (mobjDiagnostics.LogHookedMsgs || blnForceDiagnostics)
                    {
                        mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodInfo.GetCurrentMethod(),
                            "TimeoutException -> Unable to open named pipe, 'Foxtrot64' -> Error: [" + Timeout.ToString() + "]",
                            5,
                            0,
                            true,
                            genmTraceLineColor.DiagnosticsFatalError);
                    }
                }

                return blnReturnVal;
            }
            catch (Exception ex)
            {
                // Unlike most methods in this class, errors here are traced only when
                // LogHookedMsgs or the force flag is also set, so with plain tracing on an
                // exception can pass without a trace line.
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    if (mobjDiagnostics.LogHookedMsgs || blnForceDiagnostics)
                    {
                        mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodInfo.GetCurrentMethod(), 
                            "Error: [" + ex.ToString() + "]", 
                            5, 
                            0, 
                            true,
                            genmTraceLineColor.DiagnosticsFatalError);
                    }
                }

                // blnReturnVal is already true if the exception came after a "TRUE" reply was
                // parsed, for example while reading the error text, and that true is what the
                // caller gets.
                return blnReturnVal;
            }
            finally
            {
                // Flush only when still connected, since flushing a disconnected pipe can throw;
                // Close runs on every path, including early return and exceptions.
                if (npClient != null)
                {
                    if (npClient.IsConnected)
                    {
                        npClient.Flush();
                    }

                    // Close also runs after a failed connect, since the stream object exists from
                    // before IPCStartPipeConnection was called.
                    npClient.Close();
                    npClient = null;
                }
            }
        }
        /// <summary>
        /// Joins with a single backslash: ("C:\\a", "b.txt") gives "C:\\a\\b.txt", ("C:\\a\\",
        /// "b.txt") gives "C:\\a\\b.txt", and a blank or whitespace path returns just the file
        /// name. A null path throws inside the try and returns "".
        /// </summary>
        public string FinishPath(string strPath, string strFileName)
        {
            string strReturnVal = "";

            try
            {
                // Trim is used only for this test; a non-blank path is joined untrimmed, so
                // ("C:\\a ", "b") gives "C:\\a \\b".
                if (strPath.Trim() == "")
                {
                    // The file name comes back exactly as given, including null, since nothing on
                    // this branch reads it.
                    strReturnVal = strFileName;
                }
                else if (strPath.EndsWith("\\", StringComparison.CurrentCultureIgnoreCase))
                {
                    // Only a trailing backslash is recognised, not a forward slash, so ("C:/a/",
                    // "b") gives "C:/a/\\b".
                    strReturnVal = strPath + strFileName;
                }
                else
                {
                    // The file name is appended as given; a null one adds nothing, so ("C:\\a",
                    // null) gives "C:\\a\\".
                    strReturnVal = strPath + "\\" + strFileName;
                }

                return strReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        1, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsError);
                }

                return strReturnVal;
            }
        }

        /// <summary>
        /// The close item is disabled by swapping its command ID from SC_CLOSE to 0 and graying it,
        /// and enabled by finding the item with ID 0 and restoring SC_CLOSE. Enable therefore only
        /// works on a menu previously disabled by this method.
        /// </summary>
        public bool EnableCloseButton(IntPtr hwnd, bool blnEnabled)
        {
            // If GetSystemMenu returns zero, the menu calls below fail, and the method returns
            // false at the first of them.
            IntPtr hMenu = IntPtr.Zero;
            // One structure serves the read and both writes. Every field the first SetMenuItemInfo
            // sends back is therefore the value GetMenuItemInfo just filled in, apart from the ID
            // changed in between.
            MENUITEMINFO MII = new MENUITEMINFO();
            // Keeps the ID the item had when found. MII.wID is overwritten with the new ID before
            // the first write, and that write must still locate the item by the old one.
            uint intMenuID = 0;
            int intMenuItemCount = 0;

            try
            {
                #region Enter Sub

                // Paired with the exit line in finally, which is written on every return path,
                // including the early false returns.
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceEnter(
                        System.Reflection.MethodInfo.GetCurrentMethod(),
                        0,
                        genmTraceLineColor.DiagnosticsEnterExit);
                }

                #endregion

                // A stale or zero window handle ends the call here with false, before the system
                // menu is touched.
                if (IsWindow(hwnd) == false)
                {
                    #region Does the Window Exist - No

                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodInfo.GetCurrentMethod(),
                            "IsWindow(hwnd) = False -> [" + hwnd.ToString() + "]",
                            0,
                            0,
                            false,
                            genmTraceLineColor.DiagnosticsStandard);
                    }

                    return false;

                    #endregion
                }

                // With false, GetSystemMenu returns the window's own editable copy instead of
                // resetting it to the default, so changes made by an earlier call, including the
                // ID swap, are still in place for the next call.
                hMenu = GetSystemMenu(hwnd, false);

                // cbSize must equal the structure size, or the menu APIs reject the structure.
                MII.cbSize = MENUITEMINFO.sizeOf;
                // The buffer size and its space-filled string must agree in length (80), so the
                // call has room to write up to cch characters.
                MII.cch = 80;
                MII.dwTypeDat = new string(' ', (int)MII.cch);
                // fMask 3 is MIIM_STATE | MIIM_ID, so state and ID are both read and written; the
                // item is located by the ID given as the second argument, not by the structure field.
                MII.fMask = 3;

                // Enabling searches for ID 0 because a disable call leaves the close item carrying
                // that ID; disabling searches for SC_CLOSE.
                if (blnEnabled == true)
                {
                    #region Find Restart Menu Item

                    MII.wID = 0;

                    #endregion
                }
                else
                {
                    #region Find Close Menu Item

                    MII.wID = SC_CLOSE;

                    #endregion
                }

                // Fails when no item carries the searched ID. For example, a second disable call
                // finds no item with SC_CLOSE, because the first one changed it to 0, and returns
                // false here without changing anything.
                if (GetMenuItemInfo(hMenu, MII.wID, false, ref MII) == false)
                {
                    #region GetMenuItemInfo() = False

                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodInfo.GetCurrentMethod(),
                            "GetMenuItemInfo(hMenu, MII.wID, false, MII) = False -> [" + hMenu.ToString() + "], [" + MII.wID + "], [False], [" + MII + "].",
                            0,
                            0,
                            false,
                            genmTraceLineColor.DiagnosticsStandard);
                    }

                    return false;

                    #endregion
                }

                // Store the MenuItem ID we found:

                intMenuID = MII.wID;

                // Swaps the ID: enabling restores SC_CLOSE and disabling sets 0, so selecting the
                // item no longer sends SC_CLOSE.
                if (blnEnabled == true)
                {
                    MII.wID = SC_CLOSE;
                }
                else
                {
                    MII.wID = 0;
                }

                // This write still carries the mask of 3, so it stores the new ID and the state
                // exactly as read, and it finds the item by the old ID kept in intMenuID.
                if (SetMenuItemInfo(hMenu, intMenuID, false, ref MII) == false)
                {
                    #region SetMenuItemInfo() = False

                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodInfo.GetCurrentMethod(),
                            "The first call to SetMenuItemInfo( hMenu, intMenuID, false, MII) = False -> [" + hMenu.ToString() + "], [" + intMenuID + "], [False], [" + MII + "].",
                            0,
                            0,
                            false,
                            genmTraceLineColor.DiagnosticsStandard);
                    }

                    return false;

                    #endregion
                }

                // The state bits change only after the ID swap succeeded, and they are written by
                // a second call that locates the item by its new ID.
                if (blnEnabled == true)
                {
                    #region Make Close Functional

                    // OR then subtract clears exactly the grayed and disabled bits: setting them
                    // first guarantees the subtraction cannot borrow into other state bits.
                    MII.fState = MII.fState | (uint)(MFS_GRAYED | MFS_DISABLED);
                    MII.fState = MII.fState - (uint)(MFS_GRAYED | MFS_DISABLED);

                    #endregion
                }
                else
                {
                    #region Make Close Non-Functional

                    // OR leaves the other state bits as they were read, and applying it to an item
                    // that is already grayed changes nothing.
                    MII.fState = MII.fState | (uint)(MFS_GRAYED | MFS_DISABLED);

                    #endregion
                }

                // Narrowed from 3 to 1, which keeps only MIIM_STATE, so the next write changes the
                // state and leaves the new ID alone.
                MII.fMask = 1;

                // This lookup uses the new wID, which is the ID the item carries after the
                // previous call changed it.
                if (SetMenuItemInfo(hMenu, MII.wID, false, ref MII) == false)
                {
                    #region SetMenuItemInfo() = False

                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodInfo.GetCurrentMethod(),
                            "The second call to SetMenuItemInfo( hMenu, intMenuID, false, MII) = False -> [" + hMenu.ToString() + "], [" + intMenuID + "], [False], [" + MII + "].",
                            0,
                            0,
                            false,
                            genmTraceLineColor.DiagnosticsStandard);
                    }

                    return false;

                    #endregion
                }

                // Only a disable call removes items, and only when the menu handle is nonzero.
                if (blnEnabled == false && hMenu != IntPtr.Zero)
                {
                    #region Remove Item from System Menu

                    // Removal is by position from the end and assumes the last two items are the
                    // close item and the separator before it; with fewer than two items the
                    // positions underflow when cast to uint and RemoveMenu simply fails.
                    intMenuItemCount = GetMenuItemCount(hMenu);

                    // Forcibly remove the last two menu items
                    RemoveMenu(hMenu, (uint)(intMenuItemCount - 1), MF_BYPOSITION | MF_REMOVE);
                    // The last item is removed first, so count - 2 still points at the original
                    // second-to-last item. In the other order the last item would slide into
                    // position count - 2, and the count - 1 removal would miss. With 8 items,
                    // positions 7 and then 6 are removed.
                    RemoveMenu(hMenu, (uint)(intMenuItemCount - 2), MF_BYPOSITION | MF_REMOVE);
                    // Redraws right after the removal. The general redraw after this block also
                    // runs, so a disable call redraws the menu bar twice.
                    DrawMenuBar(hwnd);

                    #endregion
                }

                // Redraw the Title bar. Without this, the changes won't be recognized
                DrawMenuBar(hwnd);

                // True once the lookup and both writes succeeded; the results of RemoveMenu and
                // DrawMenuBar are not checked.
                return true;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        1, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsError);
                }

                // Any exception gives false, possibly after the menu was already partly changed,
                // since earlier writes are not undone.
                return false;
            }
            finally
            {
                #region Exit Sub

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceExit(
                        System.Reflection.MethodInfo.GetCurrentMethod(),
                        0,
                        genmTraceLineColor.DiagnosticsEnterExit);
                }

                #endregion
            }
        }
        /// <summary>
        /// On return strSQLError holds the combined ODBC diagnostics for the first step that
        /// failed, or "" on success. The connection also succeeds with SQL_SUCCESS_WITH_INFO; at
        /// any other step only SQL_SUCCESS counts as success.
        /// </summary>
        public bool ExecuteSQLStatement(string strDSN, string strSQL, out string strSQLError)
        {
            // Set true only after SQLExecDirect returns SQL_SUCCESS, so every earlier failure
            // leaves it false.
            bool blnReturnVal = false;
            short nRetVal = 0;
            // Zero doubles as the null parent that SQLAllocHandle expects when allocating an
            // environment; the same variable then receives the new environment handle.
            IntPtr handleEnvironment = IntPtr.Zero;
            IntPtr handleConnection = IntPtr.Zero;
            IntPtr handleStatement = IntPtr.Zero;
            
            // Receives the completed connection string from SQLDriverConnect. Its capacity,
            // DEFAULT_RESULT_SIZE, is also passed as the buffer length, so the driver knows how
            // much it may write.
            StringBuilder lpszOutConnStr = new StringBuilder((int)DEFAULT_RESULT_SIZE);
            // Receives from SQLDriverConnect the length of the completed connection string.
            short cbInConnStr = 0;
            // Filled by whichever GetSQLError call runs. Since at most one failing step is
            // reached, it holds one step's diagnostics, or stays "" when everything succeeded.
            string strComboSQLError = "";
            // Password values are masked before the connection string is logged, e.g.
            // "DSN=x;PWD=abc" is logged as "DSN=x;PWD=*****"; the unmasked string is still the one
            // sent to the driver.
            string strLoggedDSN = (strDSN == null) ? "" : System.Text.RegularExpressions.Regex.Replace(strDSN, @"(PWD|PASSWORD)\s*=[^;]*", "$1=*****", System.Text.RegularExpressions.RegexOptions.IgnoreCase);

            // A null strDSN gets past the masking line above as "" but throws at strDSN.Length
            // below, so it ends in the catch with false and an empty strSQLError.
            try
            {
                // The SQL text is logged as given, while the connection string is logged only in
                // its masked form.
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(),
                        "strDSN = [" + strLoggedDSN + "] -> strSQL = [" + strSQL + "]",
                        0,
                        0,
                        false,
                        genmTraceLineColor.DiagnosticsStandard);
                }

                // Attempt to create a handle; return with SUCCESS (0)
                nRetVal = SQLAllocHandle(SQL_HANDLE_ENV, handleEnvironment, out handleEnvironment);

                // Each later step runs only inside the success branch of the one before. The first
                // failure therefore skips the rest, and a single GetSQLError call records what
                // went wrong.
                if (nRetVal == SQL_SUCCESS)
                {
                    #region Handle stored in handleEnvironment is SUCCESSFULLY CREATED!

                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodInfo.GetCurrentMethod(),
                            "Call to SQLAllocHandle(SQL_HANDLE_ENV) -> Succeeded -> handleEnvironment = " + handleEnvironment.ToString(),
                            0,
                            0,
                            false,
                            genmTraceLineColor.DiagnosticsStandard);
                    }

                    // Tell ODBC like ODBC 3 standards
                    nRetVal = SQLSetEnvAttr(handleEnvironment, SQL_ATTR_ODBC_VERSION, (IntPtr)SQL_OV_ODBC3, 0);
                    // ODBC requires the version attribute on the environment before a connection
                    // handle is allocated from it, which is why this step sits between the two
                    // allocations.
                    if (nRetVal == SQL_SUCCESS)
                    {
                        #region Using ODBC3 Standards, yay!

                        if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                        {
                            mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                "Call to SQLSetEnvAttr(SQL_OV_ODBC3) -> Succeeded -> Set to use ODBC 3 Standards",
                                0,
                                0,
                                false,
                                genmTraceLineColor.DiagnosticsStandard);
                        }

                        // Attempt to create a connection handle with a proper handle for the Environment
                        nRetVal = SQLAllocHandle(SQL_HANDLE_DBC, handleEnvironment, out handleConnection);
                        // The connection handle is allocated with the environment as its parent,
                        // so it has to be freed before the environment, as the finally does.
                        if (nRetVal == SQL_SUCCESS)
                        {
                            #region Handle stored in handleConnection is SUCCESSFULLY CREATED and SUCCESSFULLY PARENTED with handleEnvironment!

                            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                            {
                                mobjDiagnostics.AddTraceItem(
                                    System.Reflection.MethodInfo.GetCurrentMethod(),
                                    "Call to SQLAllocHandle(SQL_HANDLE_DBC) -> Succeeded -> handleConnection = " + handleConnection.ToString(),
                                    0,
                                    0,
                                    false,
                                    genmTraceLineColor.DiagnosticsStandard);
                            }

                            // Attempt to use the connection string to connect to the DSN
                            nRetVal = SQLDriverConnect(handleConnection, IntPtr.Zero, strDSN, (Int16)strDSN.Length, lpszOutConnStr, DEFAULT_RESULT_SIZE, out cbInConnStr, SQL_DRIVER_COMPLETE_REQUIRED);
                            if (nRetVal == SQL_SUCCESS || nRetVal == SQL_SUCCESS_WITH_INFO)
                            {
                                #region SUCCESSFULLY CONNECTED to DSN!

                                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                                {
                                    mobjDiagnostics.AddTraceItem(
                                        System.Reflection.MethodInfo.GetCurrentMethod(),
                                        "Call to SQLDriverConnect(DSN='" + strLoggedDSN + "') -> Succeeded -> Return = " + nRetVal.ToString(),
                                        0,
                                        0,
                                        false,
                                        genmTraceLineColor.DiagnosticsStandard);
                                }

                                // Attempt to create a statement handle for the connection
                                nRetVal = SQLAllocHandle(SQL_HANDLE_STMT, handleConnection, out handleStatement);
                                // The statement handle is allocated from the live connection, so
                                // it is only usable while that connection stays open.
                                if (nRetVal == SQL_SUCCESS)
                                {
                                    #region Statment Handle SUCCESSFULLY CREATED!

                                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                                    {
                                        mobjDiagnostics.AddTraceItem(
                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                            "Call to SQLAllocHandle(SQL_HANDLE_STMT) -> Succeeded -> handleStatement = " + handleStatement.ToString(),
                                            0,
                                            0,
                                            false,
                                            genmTraceLineColor.DiagnosticsStandard);
                                    }

                                    // Only SQL_SUCCESS is accepted. SQL_SUCCESS_WITH_INFO comes
                                    // back false, and so does SQL_NO_DATA, which ODBC 3 returns
                                    // for an UPDATE or DELETE that matches no rows; both carry
                                    // diagnostics read from the statement.
                                    nRetVal = SQLExecDirect(handleStatement, strSQL, strSQL.Length);
                                    if (nRetVal == SQL_SUCCESS)
                                    {
                                        #region Statement SUCCESSFULLY SUBMITTED!

                                        if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                                        {
                                            mobjDiagnostics.AddTraceItem(
                                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                                "Call to SQLExecDirect(strSQL='" + strSQL + "') -> Succeeded",
                                                0,
                                                0,
                                                false,
                                                genmTraceLineColor.DiagnosticsStandard);
                                        }

                                        blnReturnVal = true;

                                        #endregion
                                    }
                                    else
                                    {
                                        #region Statement FAILED SUBMITTED!

                                        if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                                        {
                                            mobjDiagnostics.AddTraceItem(
                                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                                "Call to SQLExecDirect(strSQL='" + strSQL + "') -> FAILED -> returned -> " + nRetVal.ToString(),
                                                1,
                                                0,
                                                false,
                                                genmTraceLineColor.DiagnosticsError);
                                        }

                                        // Diagnostics for a failed execution are read from the
                                        // statement handle, where the driver posts them, and the
                                        // SQL text goes into the prefix.
                                        GetSQLError(SQL_HANDLE_STMT, handleStatement, "Call to SQLExecDirect(strSQL='" + strSQL + "') FAILED", out strComboSQLError);

                                        #endregion
                                    }

                                    #endregion
                                }
                                else
                                {
                                    #region Statment Handle FAILED Creation!

                                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                                    {
                                        mobjDiagnostics.AddTraceItem(
                                            System.Reflection.MethodInfo.GetCurrentMethod(),
                                            "Call to SQLAllocHandle(SQL_HANDLE_STMT) -> FAILED -> returned -> " + nRetVal.ToString(),
                                            1,
                                            0,
                                            false,
                                            genmTraceLineColor.DiagnosticsError);
                                    }

                                    GetSQLError(SQL_HANDLE_STMT, handleStatement, "Call to SQLAllocHandle(SQL_HANDLE_STMT) FAILED", out strComboSQLError);

                                    #endregion
                                }

                                #endregion
                            }
                            else
                            {
                                #region Connecto to to DSN FAILED!

                                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                                {
                                    mobjDiagnostics.AddTraceItem(
                                        System.Reflection.MethodInfo.GetCurrentMethod(),
                                        "Call to SQLDriverConnect('" + strLoggedDSN + "') -> FAILED -> returned -> " + nRetVal.ToString(),
                                        1,
                                        0,
                                        false,
                                        genmTraceLineColor.DiagnosticsError);
                                }

                                // The prefix uses the masked connection string, so the password
                                // does not appear in the prefix built here.
                                GetSQLError(SQL_HANDLE_DBC, handleConnection, "Call to SQLDriverConnect('" + strLoggedDSN + "') FAILED", out strComboSQLError);

                                #endregion
                            }

                            #endregion
                        }
                        else
                        {
                            #region Call to SQLAllocHandle(SQL_HANDLE_DBC) -> FAILED!

                            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                            {
                                mobjDiagnostics.AddTraceItem(
                                    System.Reflection.MethodInfo.GetCurrentMethod(),
                                    "Call to SQLAllocHandle(SQL_HANDLE_DBC) -> FAILED -> returned -> " + nRetVal.ToString(),
                                    1,
                                    0,
                                    false,
                                    genmTraceLineColor.DiagnosticsError);
                            }

                            GetSQLError(SQL_HANDLE_DBC, handleConnection, "Call to SQLAllocHandle(SQL_HANDLE_DBC) FAILED", out strComboSQLError);

                            #endregion
                        }

                        #endregion
                    }
                    else
                    {
                        #region Call to SQLSetEnvAttr(SQL_OV_ODBC3) -> FAILED!

                        if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                        {
                            mobjDiagnostics.AddTraceItem(
                                System.Reflection.MethodInfo.GetCurrentMethod(),
                                "Call to SQLSetEnvAttr(SQL_OV_ODBC3) -> FAILED -> returned -> " + nRetVal.ToString(),
                                1,
                                0,
                                false,
                                genmTraceLineColor.DiagnosticsError);
                        }

                        GetSQLError(SQL_HANDLE_ENV, handleEnvironment, "Call to SQLSetEnvAttr(SQL_OV_ODBC3) FAILED", out strComboSQLError);

                        #endregion
                    }

                    #endregion
                }
                else
                {
                    #region Call to SQLAllocHandle(SQL_HANDLE_ENV) -> FAILED!

                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodInfo.GetCurrentMethod(),
                            "Call to SQLAllocHandle(SQL_HANDLE_ENV) -> FAILED -> returned -> " + nRetVal.ToString(),
                            1,
                            0,
                            false,
                            genmTraceLineColor.DiagnosticsError);
                    }

                    // When the environment itself could not be allocated, handleEnvironment is
                    // still zero as it is passed here.
                    GetSQLError(SQL_HANDLE_ENV, handleEnvironment, "Call to SQLAllocHandle(SQL_HANDLE_ENV) FAILED", out strComboSQLError);

                    #endregion
                }

                // The out parameter is assigned here and again in the catch, so the caller gets
                // the gathered text on both exits.
                strSQLError = strComboSQLError.ToString();

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(),
                        "Exit Function and Return -> " + blnReturnVal.ToString(),
                        0,
                        0,
                        false,
                        genmTraceLineColor.DiagnosticsStandard);
                }

                return blnReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        1, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsError);
                }

                // Any diagnostics gathered before the exception are still handed back.
                strSQLError = strComboSQLError.ToString();

                // False even if blnReturnVal was already true, for example when the statement ran
                // but a later trace call threw.
                return false;
            }
            finally
            {
                // Cleanup runs in child-before-parent order: statement, then disconnect and
                // connection, then environment. Handles never allocated are still IntPtr.Zero here
                // and those calls just return an error code that is ignored.
                nRetVal = SQLFreeStmt(handleStatement, SQL_CLOSE);
                nRetVal = SQLFreeHandle(SQL_HANDLE_STMT, handleStatement);

                // The connection is disconnected before its handle is freed, as ODBC will not free
                // a handle that is still connected. After a failed connect, the disconnect just
                // returns an error.
                nRetVal = SQLDisconnect(handleConnection);
                nRetVal = SQLFreeHandle(SQL_HANDLE_DBC, handleConnection);

                // None of these return codes is checked, and since the finally runs after the
                // result was settled, a cleanup failure cannot change what the caller gets.
                nRetVal = SQLFreeHandle(SQL_HANDLE_ENV, handleEnvironment);
            }
        }
        /// <summary>
        /// Same-named wrapper whose inner call resolves to the two-argument FindWindow by its
        /// arguments. That call searches top-level windows only, so child controls are not found;
        /// the wrapper returns true with the handle in hwndReturn when a window matches.
        /// </summary>
        public bool FindWindow(string strClassName, string strWindowCaption, ref IntPtr hwndReturn)
        {
            bool blnReturnVal = false;

            try
            {
                // An empty class name is turned into null so FindWindow matches any class instead
                // of searching for a class named "".
                if (strClassName == string.Empty)
                {
                    strClassName = null;
                }

                // hwndReturn is overwritten even when nothing matches, becoming IntPtr.Zero, and
                // when several windows match one handle is returned. An empty caption is passed as
                // is and is not turned into null.
                hwndReturn = FindWindow(strClassName, strWindowCaption);

                if (hwndReturn != System.IntPtr.Zero)
                {
                    blnReturnVal = true;
                }

                return blnReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        5, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsFatalError);
                }

                // Reached only if the call throws, in which case hwndReturn may still hold the
                // value the caller passed in.
                return blnReturnVal;
            }
        }
        
        /// <summary>
        /// FreeLibrary lowers the module's load count by one and unloads it only at zero, so each
        /// successful load needs one matching call. After the final call, the handle and any
        /// function pointers taken from the module are no longer valid.
        /// </summary>
        public bool FreeWin32Library(IntPtr intptrModuleHandle)
        {
            bool blnReturnVal = false;

            try
            {
                #region Sub Entry Code

                // Every trace line in this method uses level 5 and the error enter/exit colour,
                // the normal path included.
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceEnter(
                        System.Reflection.MethodInfo.GetCurrentMethod(),  
                        5, 
                        genmTraceLineColor.DiagnosticsErrorEnterExit);
                }

                #endregion

                // A zero handle is rejected before FreeLibrary and returns false; only a nonzero
                // handle reaches the call.
                if (intptrModuleHandle == System.IntPtr.Zero)
                {
                    #region intptrModuleHandle = System.IntPtr.Zero -> Invalid Module Handle -> Exit Function -> Return False

                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodInfo.GetCurrentMethod(), 
                            "intptrModuleHandle = IntPtr.Zero -> Invalid Module Handle -> Exit Function -> Return False", 
                            5, 
                            0, 
                            false,          
                            genmTraceLineColor.DiagnosticsErrorEnterExit);
                    }

                    #endregion
                }
                else
                {
                    #region intptrModuleHandle <> System.IntPtr.Zero -> Call to FreeLibrary(intptrModuleHandle)

                    // True from FreeLibrary means the count was lowered, not necessarily that the
                    // module left memory.
                    blnReturnVal = FreeLibrary(intptrModuleHandle);

                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(
                            System.Reflection.MethodInfo.GetCurrentMethod(), 
                            "Call to FreeLibrary(" + intptrModuleHandle.ToString() + ") -> Return = " + blnReturnVal.ToString(), 
                            5, 
                            0, 
                            false,
                            genmTraceLineColor.DiagnosticsErrorEnterExit);
                    }

                    #endregion
                }

                return blnReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        5, 
                        0, 
                        true,            
                        genmTraceLineColor.DiagnosticsFatalError);
                }

                // Still false if the exception came before FreeLibrary returned.
                return blnReturnVal;
            }
            finally
            {
                #region Sub Exit Code

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceExit(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        5, 
                        genmTraceLineColor.DiagnosticsErrorEnterExit);
                }

                #endregion
            }
        }
        /// <summary>
        /// The buffer is sized from accChildCount read before the call, so children added in between
        /// are not fetched. Only the children returned as objects are kept: simple elements (child
        /// IDs) and unfilled entries are left out. The returned count of fetched children is
        /// ignored, and a null parent leads to a null result.
        /// </summary>
        public Accessibility.IAccessible[] GetAccessibleChildren(Accessibility.IAccessible parent)
        {
            try
            {
                // The buffer is typed object, as a child that is a simple element comes back from
                // the API as a child ID rather than an object.
                object[] p = new object[parent.accChildCount];

                int i;
                AccessibleChildren(parent, 0, parent.accChildCount, p, out i);

                // For example, a parent reporting three children, one of them a simple element
                // returned as an integer ID, yields an array of two. A parent reporting zero
                // children gets an empty buffer and, unless the call throws, an empty array rather
                // than null.
                return p.OfType<Accessibility.IAccessible>().ToArray();
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        5, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsFatalError);
                }

                return null;
            }
        }
        /// <summary>
        /// Returns the accessibility object for a window handle, or null when the API fails or the
        /// call throws. The result can be handed to GetAccessibleChildren to walk its children.
        /// </summary>
        public Accessibility.IAccessible GetAccessibilityObjectFromHandle(IntPtr intWindowHandle)
        {
            // This GUID is the interface ID requested from AccessibleObjectFromWindow; changing it
            // would ask for a different interface and the cast to IAccessible would fail.
            Guid guidAccessibitlityObject = new Guid(0x618736e0, 0x3c3d, 0x11cf, 0x81, 0x0c, 0x00, 0xaa, 0x00, 0x38, 0x9b, 0x71);
            // OBJID_WINDOW requests the object for the window itself, frame included, rather than
            // only its client area.
            uint uintObjectIDWindow = (uint)OBJID.OBJID_WINDOW;
            IAccessible targetObject = null;

            // The handle is narrowed to int for the call. In a 64-bit process, a value outside the
            // int range makes that conversion throw, and the catch turns it into null.
            try
            {
                // The IID passed is that of IAccessible, and any HRESULT other than S_OK (0)
                // yields null, so callers only ever receive a usable object or null, never a
                // partially filled reference.
                if ((uint)AccessibleObjectFromWindow((int)intWindowHandle, uintObjectIDWindow, guidAccessibitlityObject.ToByteArray(), ref targetObject) != 0)     // != S_OK
                {
                    return null;
                }

                return targetObject;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        5, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsFatalError);
                }

                return null;
            }
        }
        /// <summary>
        /// Returns the handle GetCurrentProcess gives for this process. Zero comes back only if the
        /// call throws, since the API has no failure value.
        /// </summary>
        public IntPtr GetCurrentProcessAPI()
        {
            IntPtr intptrCurrentProcess = IntPtr.Zero;

            try
            {
                // The value is a pseudo-handle for the current process, valid only inside this
                // process and not needing to be closed.
                intptrCurrentProcess =GetCurrentProcess();
                return intptrCurrentProcess;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        "Error: [" + ex.ToString() + "]", 
                        5, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsFatalError);
                }

                return intptrCurrentProcess;
            }
        }

        /// <summary>
        /// Same-named wrapper whose inner call resolves to the API overload taking an out POINT. It
        /// reports the cursor position in screen coordinates through the two ref arguments.
        /// </summary>
        public bool GetCursorPos(ref int intMouseX, ref int intMouseY)
        {
            bool blnReturnVal = false;
            POINT pt;
            
            try
            {
                blnReturnVal = GetCursorPos(out pt);
                
                // On failure both coordinates are reset to 0, so callers can't tell a failed read
                // from a cursor at the top-left corner without checking the return value.
                if (blnReturnVal == true)
                {
                    intMouseX = pt.X;
                    intMouseY = pt.Y;
                }
                else
                {
                    intMouseX = 0;
                    intMouseY = 0;
                }

                return blnReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        "Error: [" + ex.ToString() + "]", 
                        5, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsFatalError);
                }

                // When the call throws, the two ref arguments keep the caller's values instead of
                // being reset to 0 as they are on an ordinary failure.
                return blnReturnVal;
            }
        }
        /// <summary>
        /// Gets a DC for the client area of hWnd, or for the whole screen when hWnd is IntPtr.Zero,
        /// and returns zero on failure. Such a DC is given back with ReleaseDC rather than
        /// DeleteDC_API, and common DCs are shared, so it should be released soon after use.
        /// </summary>
        public IntPtr GetDC_API(IntPtr hWnd)
        {
            IntPtr intptrReturnVal = IntPtr.Zero;

            try
            {
                intptrReturnVal = GetDC(hWnd);
                return intptrReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(
                        System.Reflection.MethodInfo.GetCurrentMethod(), 
                        " -> Error: [" + ex.ToString() + "]", 
                        1, 
                        0, 
                        true,
                        genmTraceLineColor.DiagnosticsError);
                }

                return intptrReturnVal;
            }
        }
    }
}
