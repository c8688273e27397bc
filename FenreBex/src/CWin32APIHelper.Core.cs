using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.Win32;
using Microsoft.Win32.SafeHandles;
using EvlaRo;
using GalvoTra;

namespace FenreBex
{
    /// <summary>
    /// Core of the Win32 helper: construction, the shared CDiag, the OS bitness seen by the caller,
    /// constants the other parts use, and the members VB callers name that the other partial files
    /// do not hold.
    /// </summary>
    public partial class CWin32APIHelper
    {
        #region ++++++++++ FIELDS ++++++++++

        // Used for Error Reporting to Text File and/or Screen; every method checks it for null.
        private CDiag mobjDiagnostics;

        // Bit64 only when this (32-bit) process runs under WOW64; then the *_64Bit methods go
        // through Foxtrot64.exe.
        private genmOperatingSystemBitness mvenmOperatingSystemBitness;

        #endregion

        #region ++++++++++ CONSTANTS ++++++++++

        // LoadLibraryEx flag: search the DLL's own folder for its dependencies.
        private const uint mkintLOAD_WITH_ALTERED_SEARCH_PATH = 0x00000008;

        // System menu (EnableCloseButton)
        private const uint SC_CLOSE = 0xF060;
        private const uint MFS_GRAYED = 0x00000003;
        private const uint MFS_DISABLED = 0x00000003;
        private const uint MF_BYPOSITION = 0x00000400;
        private const uint MF_REMOVE = 0x00001000;

        // Accessibility
        private const uint OBJID_NATIVEOM = 0xFFFFFFF0;
        private const string TASKBAR_RUNNINGAPPS_NAME = "Running applications";
        private const string STATE_TEXT_HASPOPUP = "has popup";

        // ExitWindowsEx flags (CShutdown)
        public const uint EWX_LOGOFF = 0x00000000;
        public const uint EWX_SHUTDOWN = 0x00000001;
        public const uint EWX_REBOOT = 0x00000002;
        public const uint EWX_FORCE = 0x00000004;

        // Token access and privilege attributes (CShutdown)
        public const uint TOKEN_QUERY = 0x00000008;
        public const uint TOKEN_ADJUST_PRIVILEGES = 0x00000020;
        public const uint SE_PRIVILEGE_ENABLED = 0x00000002;

        // Registry access for the 64-bit view
        private const int KEY_ALL_ACCESS = 0x000F003F;
        private const int KEY_WOW64_64KEY = 0x00000100;

        // Window message used to close Foxtrot64.exe
        private const uint WM_CLOSE = 0x0010;

        // ODBC table list (SQLTables result columns)
        private const ushort SQL_TABLES_NAME_COLUMN = 3;
        private const ushort SQL_TABLES_TYPE_COLUMN = 4;

        #endregion

        #region ++++++++++ TYPES ++++++++++

        public enum HRESULT : int
        {
            S_OK = 0,
            S_FALSE = 1,
            E_NOTIMPL = unchecked((int)0x80004001),
            E_NOINTERFACE = unchecked((int)0x80004002),
            E_FAIL = unchecked((int)0x80004005),
            E_INVALIDARG = unchecked((int)0x80070057)
        }

        public enum OBJID : uint
        {
            OBJID_WINDOW = 0x00000000,
            OBJID_SYSMENU = 0xFFFFFFFF,
            OBJID_TITLEBAR = 0xFFFFFFFE,
            OBJID_MENU = 0xFFFFFFFD,
            OBJID_CLIENT = 0xFFFFFFFC,
            OBJID_VSCROLL = 0xFFFFFFFB,
            OBJID_HSCROLL = 0xFFFFFFFA,
            OBJID_SIZEGRIP = 0xFFFFFFF9,
            OBJID_CARET = 0xFFFFFFF8,
            OBJID_CURSOR = 0xFFFFFFF7,
            OBJID_ALERT = 0xFFFFFFF6,
            OBJID_SOUND = 0xFFFFFFF5,
            OBJID_QUERYCLASSNAMEIDX = 0xFFFFFFF4,
            OBJID_NATIVEOM = 0xFFFFFFF0
        }

        public enum TokenElevationType : uint
        {
            TokenElevationTypeDefault = 1,
            TokenElevationTypeFull = 2,
            TokenElevationTypeLimited = 3
        }

        public enum TokenInformationClass
        {
            TokenUser = 1,
            TokenGroups = 2,
            TokenPrivileges = 3,
            TokenOwner = 4,
            TokenPrimaryGroup = 5,
            TokenDefaultDacl = 6,
            TokenSource = 7,
            TokenType = 8,
            TokenImpersonationLevel = 9,
            TokenStatistics = 10,
            TokenRestrictedSids = 11,
            TokenSessionId = 12,
            TokenGroupsAndPrivileges = 13,
            TokenSessionReference = 14,
            TokenSandBoxInert = 15,
            TokenAuditPolicy = 16,
            TokenOrigin = 17,
            TokenElevationType = 18,
            TokenLinkedToken = 19,
            TokenElevation = 20
        }

        #endregion

        #region ++++++++++ CONSTRUCTOR / PROPERTIES ++++++++++

        public CWin32APIHelper()
        {
            mobjDiagnostics = null;

            // A 32-bit process on 64-bit Windows sees a redirected file system and registry, so
            // that case is reported as Bit64 and served through the 64-bit helper.
            mvenmOperatingSystemBitness = Is32BitAppRunningOn64BitOS() ? genmOperatingSystemBitness.Bit64 : genmOperatingSystemBitness.Bit32;
        }

        public CDiag Diagnostics
        {
            get { return mobjDiagnostics; }
            set { mobjDiagnostics = value; }
        }

        public genmOperatingSystemBitness OperatingSystemBitness
        {
            get { return mvenmOperatingSystemBitness; }
        }

        #endregion

        #region ++++++++++ METHODS ++++++++++

        public bool AttachThreadInput_API(uint uintThreadIDToAttach, uint uintThreadIDToAttachTo, bool blnAttach)
        {
            bool blnReturnVal = false;

            try
            {
                blnReturnVal = AttachThreadInput(uintThreadIDToAttach, uintThreadIDToAttachTo, blnAttach);
                return blnReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + ex.ToString() + "]", 1, 0, true, genmTraceLineColor.DiagnosticsError);
                }

                return blnReturnVal;
            }
        }

        /// <summary>
        /// AdjustTokenPrivileges with the previous state returned; the buffer length passed is the
        /// size of PreviousState.
        /// </summary>
        public bool AdjustTokenPrivilegesAPI3(IntPtr ptrTokenHandle, bool blnDisableAllPrivileges, ref TOKEN_PRIVILEGES udtNewState, ref TOKEN_PRIVILEGES udtPreviousState, ref int intReturnLength)
        {
            bool blnReturnVal = false;

            try
            {
                blnReturnVal = AdjustTokenPrivileges(ptrTokenHandle, blnDisableAllPrivileges, ref udtNewState, Marshal.SizeOf(typeof(TOKEN_PRIVILEGES)), ref udtPreviousState, ref intReturnLength);
                return blnReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.DiagnosticsFatalError);
                }

                return blnReturnVal;
            }
        }

        /// <summary>
        /// Asks Foxtrot64.exe to close (WM_CLOSE) and waits up to 5 seconds for its window to go; with
        /// blnForceClose a helper still running after that is killed. True when it is not running
        /// afterwards (also when it was not running at all).
        /// </summary>
        public bool CloseFoxtrot64Exe(bool blnForceClose)
        {
            IntPtr hwndFoxtrot64 = IntPtr.Zero;
            uint uintProcessID = 0;

            try
            {
                if (!IsFoxtrot64ExeRunning(ref hwndFoxtrot64))
                {
                    return true;
                }

                GetWindowThreadProcessId(hwndFoxtrot64, out uintProcessID);
                PostMessage(hwndFoxtrot64, WM_CLOSE, IntPtr.Zero, IntPtr.Zero);

                Stopwatch objWatch = Stopwatch.StartNew();
                while (objWatch.ElapsedMilliseconds < 5000 && IsFoxtrot64ExeRunning(ref hwndFoxtrot64))
                {
                    System.Threading.Thread.Sleep(50);
                }

                if (IsFoxtrot64ExeRunning(ref hwndFoxtrot64) && blnForceClose && uintProcessID != 0)
                {
                    using (Process objProcess = Process.GetProcessById((int)uintProcessID))
                    {
                        objProcess.Kill();
                        objProcess.WaitForExit(5000);
                    }
                }

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "blnForceClose = " + blnForceClose.ToString() + " -> Foxtrot64 window = " + hwndFoxtrot64.ToString("X"), 1, 0, false, genmTraceLineColor.DiagnosticsStandard);
                }

                return !IsFoxtrot64ExeRunning(ref hwndFoxtrot64);
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.DiagnosticsFatalError);
                }

                return false;
            }
        }

        /// <summary>
        /// Creates (or opens) a key in the 64-bit registry view, as SubKeyExists64Bit and
        /// Delete64BitSubKey read and delete it. Null on failure.
        /// </summary>
        public RegistryKey Create64BitSubKey(string Key, RegistryHive RemoteBaseKey = RegistryHive.LocalMachine)
        {
            FieldInfo fieldInfo = GetHkeyField();
            IntPtr intptrKey = IntPtr.Zero;
            uint uintDisposition = 0;

            try
            {
                RegistryKey rkRemoteBaseKey = RegistryKey.OpenRemoteBaseKey(RemoteBaseKey, Environment.MachineName);

                if (RegCreateKeyEx(((SafeHandle)fieldInfo.GetValue(rkRemoteBaseKey)).DangerousGetHandle(), Key, 0, null, 0, KEY_ALL_ACCESS | KEY_WOW64_64KEY, IntPtr.Zero, out intptrKey, out uintDisposition) != 0)
                {
                    return null;
                }

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Key = '" + Key + "' -> Disposition = " + ((RegistryDispositionValue)uintDisposition).ToString(), 0, 0, false, genmTraceLineColor.DiagnosticsStandard);
                }

                return RegistryKey.FromHandle((SafeRegistryHandle)CreateRegistrySafeHandle(intptrKey));
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + ex.ToString() + "]", 1, 0, true, genmTraceLineColor.DiagnosticsError);
                }

                return null;
            }
        }

        /// <summary>
        /// Lists the tables (TABLE and SYSTEM TABLE, the latter being how spreadsheet drivers report
        /// sheets) of the ODBC data source strDSN. On failure strSQLError holds the ODBC diagnostics.
        /// </summary>
        public bool GetODBCTableNames(string strDSN, out string[] aryTableNames, out string strSQLError)
        {
            bool blnReturnVal = false;
            short nRetVal = 0;
            IntPtr handleEnvironment = IntPtr.Zero;
            IntPtr handleConnection = IntPtr.Zero;
            IntPtr handleStatement = IntPtr.Zero;
            StringBuilder lpszOutConnStr = new StringBuilder(DEFAULT_RESULT_SIZE);
            short cbOutConnStr = 0;
            string strComboSQLError = "";
            List<string> lstTableNames = new List<string>();

            aryTableNames = new string[] { };

            try
            {
                nRetVal = SQLAllocHandle(SQL_HANDLE_ENV, handleEnvironment, out handleEnvironment);
                if (nRetVal != SQL_SUCCESS)
                {
                    GetSQLError(SQL_HANDLE_ENV, handleEnvironment, "Call to SQLAllocHandle(SQL_HANDLE_ENV) FAILED", out strComboSQLError);
                }
                else if ((nRetVal = SQLSetEnvAttr(handleEnvironment, SQL_ATTR_ODBC_VERSION, (IntPtr)SQL_OV_ODBC3, 0)) != SQL_SUCCESS)
                {
                    GetSQLError(SQL_HANDLE_ENV, handleEnvironment, "Call to SQLSetEnvAttr(SQL_OV_ODBC3) FAILED", out strComboSQLError);
                }
                else if ((nRetVal = SQLAllocHandle(SQL_HANDLE_DBC, handleEnvironment, out handleConnection)) != SQL_SUCCESS)
                {
                    GetSQLError(SQL_HANDLE_DBC, handleConnection, "Call to SQLAllocHandle(SQL_HANDLE_DBC) FAILED", out strComboSQLError);
                }
                else if ((nRetVal = SQLDriverConnect(handleConnection, IntPtr.Zero, strDSN, (short)strDSN.Length, lpszOutConnStr, DEFAULT_RESULT_SIZE, out cbOutConnStr, SQL_DRIVER_NOPROMPT)) != SQL_SUCCESS && nRetVal != SQL_SUCCESS_WITH_INFO)
                {
                    GetSQLError(SQL_HANDLE_DBC, handleConnection, "Call to SQLDriverConnect() FAILED", out strComboSQLError);
                }
                else if ((nRetVal = SQLAllocHandle(SQL_HANDLE_STMT, handleConnection, out handleStatement)) != SQL_SUCCESS)
                {
                    GetSQLError(SQL_HANDLE_DBC, handleConnection, "Call to SQLAllocHandle(SQL_HANDLE_STMT) FAILED", out strComboSQLError);
                }
                else if ((nRetVal = SQLTables(handleStatement, null, 0, null, 0, null, 0, null, 0)) != SQL_SUCCESS && nRetVal != SQL_SUCCESS_WITH_INFO)
                {
                    GetSQLError(SQL_HANDLE_STMT, handleStatement, "Call to SQLTables() FAILED", out strComboSQLError);
                }
                else
                {
                    StringBuilder sbTableName = new StringBuilder(256);
                    StringBuilder sbTableType = new StringBuilder(64);
                    IntPtr intptrLength;

                    while ((nRetVal = SQLFetch(handleStatement)) == SQL_SUCCESS || nRetVal == SQL_SUCCESS_WITH_INFO)
                    {
                        sbTableName.Length = 0;
                        sbTableType.Length = 0;
                        SQLGetData(handleStatement, SQL_TABLES_NAME_COLUMN, SQL_C_CHAR, sbTableName, (IntPtr)sbTableName.Capacity, out intptrLength);
                        SQLGetData(handleStatement, SQL_TABLES_TYPE_COLUMN, SQL_C_CHAR, sbTableType, (IntPtr)sbTableType.Capacity, out intptrLength);

                        string strType = sbTableType.ToString().ToUpper();
                        if (strType == "TABLE" || strType == "SYSTEM TABLE")
                        {
                            lstTableNames.Add(sbTableName.ToString());
                        }
                    }

                    aryTableNames = lstTableNames.ToArray();
                    blnReturnVal = true;
                }

                strSQLError = strComboSQLError;

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Exit Function and Return -> " + blnReturnVal.ToString() + " -> " + lstTableNames.Count.ToString() + " table(s)", 0, 0, false, genmTraceLineColor.DiagnosticsStandard);
                }

                return blnReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + ex.ToString() + "]", 1, 0, true, genmTraceLineColor.DiagnosticsError);
                }

                strSQLError = strComboSQLError;
                return false;
            }
            finally
            {
                try
                {
                    if (handleStatement != IntPtr.Zero)
                    {
                        SQLFreeStmt(handleStatement, SQL_CLOSE);
                        SQLFreeHandle(SQL_HANDLE_STMT, handleStatement);
                    }

                    if (handleConnection != IntPtr.Zero)
                    {
                        SQLDisconnect(handleConnection);
                        SQLFreeHandle(SQL_HANDLE_DBC, handleConnection);
                    }

                    if (handleEnvironment != IntPtr.Zero)
                    {
                        SQLFreeHandle(SQL_HANDLE_ENV, handleEnvironment);
                    }
                }
                catch (Exception)
                {
                }
            }
        }

        public uint GetPixel_API(IntPtr hDC, int intXPos, int intYPos)
        {
            uint uintReturnVal = 0;

            try
            {
                uintReturnVal = GetPixel(hDC, intXPos, intYPos);
                return uintReturnVal;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + ex.ToString() + "]", 1, 0, true, genmTraceLineColor.DiagnosticsError);
                }

                return uintReturnVal;
            }
        }

        /// <summary>
        /// Reads one value of an INI file (the counterpart of WritePrivateProfileStr); strDefault when
        /// the section or key is missing.
        /// </summary>
        public string GetPrivateProfileString(string strSection, string strKey, string strDefault, string strFullIniFilePath)
        {
            StringBuilder sbValue = new StringBuilder(4096);

            try
            {
                GetPrivateProfileString(strSection, strKey, strDefault, sbValue, sbValue.Capacity, strFullIniFilePath);
                return sbValue.ToString();
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + ex.ToString() + "]", 1, 0, true, genmTraceLineColor.DiagnosticsError);
                }

                return strDefault;
            }
        }

        #endregion

        #region ++++++++++ HELPERS ++++++++++

        /// <summary>
        /// Splits a full path into its folder, its drive (root) and its file name.
        /// </summary>
        private void GetPathElements(string strFullPath, ref string strDirectory, ref string strDrive, ref string strFileName)
        {
            strDirectory = System.IO.Path.GetDirectoryName(strFullPath) ?? "";
            strDrive = System.IO.Path.GetPathRoot(strFullPath) ?? "";
            strFileName = System.IO.Path.GetFileName(strFullPath) ?? "";
        }

        #endregion
    }
}
