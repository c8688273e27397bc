using System;
using System.Linq;
using System.Text;
using System.Diagnostics;
using System.Security.Principal;
using System.Reflection;

using System.Drawing;
using System.Windows.Forms;

using Accessibility;

using FenreBex;

namespace FenreBex
{
    public partial class CWin32APIHelper
    {

        #region .  MAIN METHODS  .
        /// <summary>
        /// Returns the total number of Foxtrot application instances running on the Server at the moment this method is called.
        /// </summary>
        /// <param name="intMaxRunningFoxtrotApps"> Stop counting once this many instances are found. Zero counts all instances. </param>
        /// <returns> Integer. The total count of Foxtrot App. Instances. </returns>
        public int GetTotalRunningFoxtrotExes(int intMaxRunningFoxtrotApps = 0)
        {
            IntPtr hwndChild = IntPtr.Zero;
            IntPtr hwndDesktop = IntPtr.Zero;

            string strCaption = string.Empty;

            //Target window Captions
            string strFoxtrotMsgListenerAlt = "FoxtrotOne Message Listener".ToUpper();
            // These four captions are the complete list of listener windows counted as running
            // instances. A new listener caption has to be added here and to the comparison below.
            string strFoxtrotMsgListener = "Foxtrot RPA Message Listener".ToUpper();
            string strFoxtrotMsgListenerX = "FoxtrotOne (FoxtrotX) Message Listener".ToUpper();
            string strFoxtrotExtenderListener = "Foxtrot Extender Listener".ToUpper();

            int intTotalFoxtrotAppCount = 0;

            try
            {
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Enter Function -> Bef call -> GetDesktopWindow()");
                }

                //Get the Desktop window handle
                hwndDesktop = GetDesktopWindow();

                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "GetDesktopWindow() = " + hwndDesktop.ToString("X"));
                }

                //Get the first child window of the Desktop
                hwndChild = GetWindow(hwndDesktop, genmGetWindowRelationship.GW_CHILD);

                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "FIRST Child Window -> hwndChild = " + hwndChild.ToString("X"));
                }

                //Loop through all Child Window of the Current User's Session (Desktop).
                while (hwndChild != IntPtr.Zero)
                {
                    //Get Window Caption
                    strCaption = GetWindowCaption_InternalGetWindowText(hwndChild);

                    if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                    {
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "GetWindowCaption(" + hwndChild.ToString("X") + ") -> Returned strCaption = '" + strCaption + "'");
                    }

                    //Check if the current Foxtrot.exe process/window (hwndChild) has an MSL loaded and ready to accept windows messages from FBRPA.exe
                    if ((strCaption.ToUpper() == strFoxtrotMsgListener.ToUpper()) || 
                        (strCaption.ToUpper() == strFoxtrotMsgListenerAlt.ToUpper()) ||
                        (strCaption.ToUpper() == strFoxtrotMsgListenerX.ToUpper()) || 
                        (strCaption.ToUpper() == strFoxtrotExtenderListener.ToUpper() ))
                    {
                        // Counts one instance per matching top-level window, so a process that
                        // shows several listener captions at once is counted more than once.
                        intTotalFoxtrotAppCount = intTotalFoxtrotAppCount + 1;

                        if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                        {
                            mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Found Foxtrot Msg Listener Form -> strCaption='" + strCaption + "' -> WindowHandle=" + hwndChild.ToString("X"));
                            mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Increment counter -> intTotalFoxtrotAppCount = " + intTotalFoxtrotAppCount.ToString());
                        }
                    }

                    //Get the Next Window in a Loop and Loop
                    hwndChild = GetWindow(hwndChild, genmGetWindowRelationship.GW_HWNDNEXT);

                    if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                    {
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Analyze NEXT SIBLING Window -> " + hwndChild.ToString("X"));
                    }

                    //Check if we have enough Foxtrot.exe processes/sessions running that equals to the number of Max Running Apps that
                    //needs to be used for the next Initialize Instance. If so, break from the current loop looking for more 
                    //Foxtrot Instance window handles since we have enough of them.
                    //If the Max RunningFoxtrotApps were not specified, just loop through all running instance.
                    if (intMaxRunningFoxtrotApps > 0 && intTotalFoxtrotAppCount >= intMaxRunningFoxtrotApps)
                    {
                        //Enume stats
                        if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                        {
                            mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Exit loop the intMaxFoxtrotApps " + intMaxRunningFoxtrotApps + " is equal to or greater than the intTotalRunningApps" + intTotalFoxtrotAppCount + ".");
                        }

                        //Break out the loop
                        break;
                    }
                }

                //Return with total running Foxtrot Apps
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Exit Function -> Return -> intTotalFoxtrotAppCount = " + intTotalFoxtrotAppCount.ToString());
                }

                //Return the total running Foxtrot Apps count
                return intTotalFoxtrotAppCount;
            }

            //Error Trap
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error: [" + err.ToString() + "] -> Return -> intTotalFoxtrotAppCount = " + intTotalFoxtrotAppCount.ToString(), 5, 0, true, GalvoTra.genmTraceLineColor.TraceError);
                }

                //Return the count found so far
                return intTotalFoxtrotAppCount;
            }
        }

        /// <summary>
        /// Returns the total number of Foxtrot application instances running on the Server at the moment this method is called - using the Process.GetProcesses() Method.
        /// </summary>
        /// <returns> Integer. The total count of Foxtrot App. Instances. </returns>
        public int GetTotalRunningFoxtrotExes_UsingProcesses()
        {
            string strCurrent_ModuleName = string.Empty;
            int intRetVal = 0;
            try
            {
                //Get the Processes running on this Server
                Process[] objProcesses = Process.GetProcesses();

                intRetVal = 0;
                // Process objects are not disposed in this loop, so each call holds their handles
                // until finalization.
                for (int intArrPos = 0; (intArrPos < objProcesses.Length); intArrPos++)
                {
                    Process objCurrentProcess = objProcesses[intArrPos];

                    try
                    {
                        //Get the NAme of the process
                        strCurrent_ModuleName = objCurrentProcess.Modules[0].ModuleName;

                        // Only the module file names Foxtrot.exe and FoxtrotX.exe are counted,
                        // ignoring case. Here a process counts once however many windows it has,
                        // unlike the caption-based count.
                        if (strCurrent_ModuleName.ToUpper() == "Foxtrot.exe".ToUpper() || strCurrent_ModuleName.ToUpper() == "FoxtrotX.exe".ToUpper())
                        {
                            intRetVal++;
                        }
                    }

                    //One of the running process is exiting the application and the process id does not exist
                    catch
                    {
                    }
                }

                //Return the total running Foxtrot Apps
                return intRetVal;
            }

            //Error Trap
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error: [" + err.ToString() + "]", 5, 0, true, GalvoTra.genmTraceLineColor.TraceError);
                }

                //Return the count found so far
                return intRetVal;
            }
        }

        /// <summary>
        /// This function gets the user name.
        /// </summary>
        /// <returns> The name of the current logged in user, or an empty string on failure. </returns>
        public string GetUserName()
        {
            try
            {
                //Allocate the Buffer for the return string (255 chars).
                System.Text.StringBuilder sbuBuffer = new System.Text.StringBuilder(255);
                //Allocate the Capacity for the return string
                int intBufferLength = sbuBuffer.Capacity;

                // Call Win32API Declared funtion to return the Current logged in user.
                GetUserName(sbuBuffer, ref intBufferLength);

                // Return to caller
                return sbuBuffer.ToString();

            }
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + err.ToString() + "]", 1, 0, true);
                }
                //Return to caller with failure
                return "";
            }

            finally
            {
            }
        }

        /// <summary>
        /// This function gets the child, sibling or parent window handle of the passed in Window Handle.
        /// </summary>
        /// <param name="hwndTarget"> Window handle to get the associated child, sibling or parent window handle of. </param>
        /// <param name="venmGetWindowRelationship"> Enum specified to get the child, sibling or parent window handle of the passed in window handle. </param>
        /// <returns> Window Handle (intptr) of the child, sibling or parent window. </returns>
        public IntPtr GetWindow_API(IntPtr hwndTarget, genmGetWindowRelationship venmGetWindowRelationship)
        {
            IntPtr intptrhwndWindow = IntPtr.Zero;

            try
            {
                //Call Win32API Declared funtion to return the window handle object of the passed in window handle.
                intptrhwndWindow = GetWindow(hwndTarget, venmGetWindowRelationship);

                return intptrhwndWindow;

            }
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + err.ToString() + "]", 1, 0, true);
                }
                //Return to caller with failure
                return intptrhwndWindow;
            }
        }

        /// <summary>
        /// This function gets the caption of the passed in window handle.
        /// </summary>
        /// <param name="hwndTarget">Window handle to get the caption of. </param>
        /// <returns> String containing the Window Caption. </returns>
        public string GetWindowCaption(IntPtr hwndTarget)
        {
            //Return values of the SendMessage calls
            IntPtr intptrRet = IntPtr.Zero;
            IntPtr intptrLength = IntPtr.Zero;
            IntPtr intptrMaxLen = IntPtr.Zero;
            
            try
            {
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Enter Function -> Bef call -> SendMessage(" + hwndTarget.ToString("X") + ", genmWndMsg.WM_GETTEXTLENGTH, IntPtr.Zero, IntPtr.Zero)");
                }

                //Find the length of the caption end (pointer to the null) using WM_GETTEXTLENGTH
                intptrLength = SendMessage(hwndTarget, genmWndMsg.WM_GETTEXTLENGTH, IntPtr.Zero, IntPtr.Zero);

                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Aft call -> SendMessage(" + hwndTarget.ToString("X") + ", genmWndMsg.WM_GETTEXTLENGTH, IntPtr.Zero, IntPtr.Zero) -> Return -> ptrLength = " + intptrLength.ToString());
                }

                //Allocate the Buffer for the return string based on the length of the caption text. add 1 for the Terminating null characher
                StringBuilder strBuffer = new System.Text.StringBuilder(intptrLength.ToInt32() + 1);
                //Allocate the Capacity for the pointer parameter.
                intptrMaxLen = new IntPtr(intptrLength.ToInt32() + 1);

                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "StringBuilder -> strBuffer.Length=" + strBuffer.Length.ToString() + " -> strBuffer.Capacity=" + strBuffer.Capacity.ToString() + " -> ptrMaxLen=" + intptrMaxLen.ToInt32());
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Bef call -> SendMessage(" + hwndTarget.ToString("X") + ", genmWndMsg.WM_GETTEXT, " + intptrMaxLen.ToInt32() + ", strBuffer)");
                }

                //Get the Text Caption of the window
                intptrRet = SendMessage(hwndTarget, genmWndMsg.WM_GETTEXT, intptrMaxLen, strBuffer);

                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Aft call -> SendMessage(" + hwndTarget.ToString("X") + ", genmWndMsg.WM_GETTEXT, " + intptrMaxLen.ToInt32() + ", strBuffer) -> Return -> ptrRet=" + intptrRet.ToInt32());
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Exit Function -> Return -> strBuffer='" + strBuffer.ToString() + "'");
                }

                // Return the window caption to caller
                return strBuffer.ToString();

            }
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + err.ToString() + "]", 1, 0, true);
                }
                //Return to caller with failure
                return "";
            }
        }
        /// <summary>
        /// Reads the caption with InternalGetWindowText, which does not send a message to the
        /// owning window and so cannot block on a hung window. Returns an empty string on any
        /// error.
        /// </summary>
        public string GetWindowCaption_InternalGetWindowText(IntPtr hwndTarget)
        {
            try
            {
                //Call Win32API Declared funtion to return the caption of the window handle passed in.
                int intRetChars;
                // 4096 bytes hold 2048 UTF-16 characters, so half the byte count is passed
                // as the maximum character count. The decode below assumes the API writes Unicode
                // into this byte array.
                byte[] aryRet_Caption = new byte[4096];
                intRetChars = aryRet_Caption.GetLength(0) / 2;

                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Before call to InternalGetWindowText(): hwndTarget -> " + hwndTarget.ToString("X") + ".", 0, 0, true);
                }

                //Get the window text into the buffer
                InternalGetWindowText(hwndTarget, aryRet_Caption, intRetChars);

                //Trim the returned string by only using the right length of the return string 
                //so that we don't report trailing spaces (trim trailing zeroes from the value)
                string strCaption = Encoding.Unicode.GetString(aryRet_Caption).TrimEnd('\0');

                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "After call to InternalGetWindowText(): strCaption -> " + strCaption.ToString() + ".", 0, 0, true);
                }

                return strCaption;
            }

            //Error Trap
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + err.ToString() + "]", 1, 0, true);
                }

                return "";
            }
        }

        /// <summary>
        /// This function gets the specified window rect structure based on the passed in window handle.
        /// </summary>
        /// <param name="intptrWindowHandle"> Window Handle to return the window rect for. </param>
        /// <param name="rectWindow"> Return window rectangle. </param>
        /// <returns> Returns True if the window rectangle of the passed in Window handle was returned. </returns>
        public bool GetWindowScreenRect(IntPtr intptrWindowHandle, ref StructTypes.RECT rectWindow)
        {
            try
            {
                //Call Win32API Declared funtion to return the window rectangle
                if (GetWindowRect(intptrWindowHandle, ref rectWindow))
                {
                    //Save diag trace
                    if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                    {
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "GetWindowRect(" + intptrWindowHandle.ToString() + ") -> Success -> rectWindow(L,T,R,B) = (" + rectWindow.Left + "," + rectWindow.Top + "," + rectWindow.Right + "," + rectWindow.Bottom + ")", 1);
                    }

                    return true;
                }

                else
                {
                    //Save Trace Statistics - Exit Function
                    if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                    {
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "GetWindowRect(" + intptrWindowHandle.ToString() + ") -> FAILED", 1, 0, true);
                    }

                    return false;
                }
            }

            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + err.ToString() + "]", 1, 0, true);
                }
                //Return to caller with failure
                return false;
            }
        }

        /// <summary>
        /// This function gets the windows directory.
        /// </summary>
        /// <returns> The Windows directory path, or an empty string on failure. </returns>
        public string GetWindowsDirectory()
        {
            try
            {
                System.Text.StringBuilder winDir = new System.Text.StringBuilder(260);
                // 260 matches the StringBuilder capacity. A path that does not fit is not
                // reported, and the method returns whatever the buffer holds.
                GetWindowsDirectory(winDir, 260);
                return winDir.ToString();
            }

            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + err.ToString() + "]", 1, 0, true);
                }
                //Return to caller with failure
                return "";
            }

            finally
            {
                
            }
        }

        /// <summary>
        /// This function gets the window and process ids for the passed in window handle.
        /// </summary>
        /// <param name="hwndTargetWindow"> Window handle to find the process and window ids for. </param>
        /// <param name="uintProcessID"> Returns the process id for the passed in window handle. </param>
        /// <returns> Returns the associated window threadid for the passed in window handle. </returns>
        public uint GetWindowThreadProcessId_API(IntPtr hwndTargetWindow, ref uint uintProcessID)
        {
            uint intWindowThreadID = 0;

            try
            {
                //Call the Windows API function to get the Process and Window ThreadID and saves the processID into the varaible passed as its 2nd parameter parameter.
                intWindowThreadID = GetWindowThreadProcessId(hwndTargetWindow, out uintProcessID);

                return intWindowThreadID;
            }
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + err.ToString() + "]", 1, 0, true);
                }
                //Return to caller with failure
                return intWindowThreadID;
            }
        }

        /// <summary>
        /// This function gets the window thread process id for the passed in window handle.
        /// </summary>
        /// <param name="hwndTargetWindow"> Window handle to get the window thread process id for. </param>
        /// <param name="intptrProcessID"> Pointer that receives the process id. </param>
        /// <returns> Integer. The Window thread process id. </returns>
        public uint GetWindowThreadProcessId_API(IntPtr hwndTargetWindow, IntPtr intptrProcessID)
        {
            uint intWindowThreadID = 0;

            try
            {
                //Call the Windows API function to get the Process and Window ThreadID and saves the processID into the varaible passed as its 2nd parameter parameter.
                intWindowThreadID = GetWindowThreadProcessId(hwndTargetWindow, intptrProcessID);

                return intWindowThreadID;
            }
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + err.ToString() + "]", 1, 0, true);
                }
                //Return to caller with failure
                return intWindowThreadID;
            }
        }

        /// <summary>
        /// This function gets the mouseover button caption in the TRAYTASKBAR.
        /// </summary>
        /// <param name="hwndMSTaskListWClass"> Handle to the MSTaskListWClass window. </param>
        /// <param name="intMouseXCoord"> Mouse current X Value. </param>
        /// <param name="intMouseYCoord"> Mouse current Y Value. </param>
        /// <returns> The caption of the taskbar button under the point, or an empty string. </returns>
        public string GetMouseoverButtonCaption(IntPtr hwndMSTaskListWClass, int intMouseXCoord, int intMouseYCoord)
        {

            //Get the handle of the pointer to the thing derived from IAccessible
            IAccessible oAccessibleTaskbar = GetAccessibilityObjectFromHandle(hwndMSTaskListWClass);
            IAccessible oAccessibleTaskbarFromPoint = GetAccessibleTaskbarObject(oAccessibleTaskbar);

            // Get information about the object corresponding to the point, which is superimposed on the taskbar
            object varHitTest = oAccessibleTaskbarFromPoint.accHitTest(intMouseXCoord, intMouseYCoord);

            //If point found was a client area then get the object
            string strButtonCaption = "";

            //Fix the error -> Unable to cast object of type 'System.__ComObject' to type 'System.IConvertible'
            try
            {
                // accHitTest returns an int child id when the point is on a simple child. It
                // returns an IAccessible object when the child is a full object, and null when the
                // point is outside. The cast throws for the latter two, and the catch then leaves
                // the caption empty.
                int intHitTest = (int)varHitTest;
                // get_accName can return null, and ToString on null throws. That case also falls
                // into the catch and returns an empty caption.
                strButtonCaption = oAccessibleTaskbarFromPoint.get_accName(intHitTest).ToString();
            }

            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), $" -> Error: [{err.ToString()}]", 1, 0, true, GalvoTra.genmTraceLineColor.TraceError);
                }
            }

            return strButtonCaption;
        }

        /// <summary>
        /// This function gets the mouseover button location in TRAYTASKBAR.
        /// </summary>
        /// <param name="hwndMSTaskListWClass"> Handle to the MSTaskListWClass window. </param>
        /// <param name="intMouseXCoord"> Mouse current X Value. </param>
        /// <param name="intMouseYCoord"> Mouse current Y Value. </param>
        /// <returns> The location of the taskbar button under the point, or an empty rectangle. </returns>
        public Rectangle GetMouseoverButtonLocation(IntPtr hwndMSTaskListWClass, int intMouseXCoord, int intMouseYCoord)
        {

            //Get the handle of the pointer to the thing derived from IAccessible
            IAccessible oAccessibleTaskbar = GetAccessibilityObjectFromHandle(hwndMSTaskListWClass);
            IAccessible oAccessibleTaskbarFromPoint = GetAccessibleTaskbarObject(oAccessibleTaskbar);

            // Get information about the object corresponding to the point, which is superimposed on the taskbar
            object varHitTest = oAccessibleTaskbarFromPoint.accHitTest(intMouseXCoord, intMouseYCoord);

            //If point found was a client area then get the object
           Rectangle rectButtonLocation = new Rectangle();

            //Fix the error -> Unable to cast object of type 'System.__ComObject' to type 'System.IConvertible'
            try
            {
                // The same hit-test rule applies here: only an int child id produces a location.
                // Otherwise the rectangle stays at its default of all zeros.
                int intHitTest = (int)varHitTest;
                rectButtonLocation = GetTaskbarButtonLocation(oAccessibleTaskbarFromPoint, intHitTest);
            }

            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + err.ToString() + "]", 1, 0, true);
                }
            }

            return rectButtonLocation;
        }

        /// <summary>
        /// This function gets the mouseover button index.
        /// </summary>
        /// <param name="hwndMSTaskListWClass"> Handle to the MSTaskListWClass window. </param>
        /// <param name="intMouseXCoord"> Mouse current X Value. </param>
        /// <param name="intMouseYCoord"> Mouse current Y Value. </param>
        /// <returns> The index of the taskbar button under the point, or -1. </returns>
        public int GetMouseoverButtonIndex(IntPtr hwndMSTaskListWClass, int intMouseXCoord, int intMouseYCoord)
        {
            //Get the handle of the pointer to the thing derived from IAccessible
            IAccessible oAccessibleTaskbar = GetAccessibilityObjectFromHandle(hwndMSTaskListWClass);
            IAccessible oAccessibleTaskbarFromPoint = GetAccessibleTaskbarObject(oAccessibleTaskbar);

            // Get information about the object corresponding to the point, which is superimposed on the taskbar
            object varHitTest = oAccessibleTaskbarFromPoint.accHitTest(intMouseXCoord, intMouseYCoord);

            //Fix the error -> Unable to cast object of type 'System.__ComObject' to type 'System.IConvertible'
            try
            {
                //If point found was a client area then get the object
                int intHitTest = (int)varHitTest;

                //Enume stats
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "### MOUSEOVER BUTTON INDEX : " + intHitTest.ToString(), 1, 0, true);
                }

                return intHitTest;

            }

            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + err.ToString() + "]", 1, 0, true);
                }
            }

            return -1;
        }

        /// <summary>
        /// This function checks if local admin privilege.
        /// </summary>
        /// <param name="venmUserStatus"> reference type enum containing return userstatus code. </param>
        /// <returns> True if the current user has local admin privilege. </returns>
        public bool IsLocalAdmin(ref genmUserStatus venmUserStatus)
        {
            bool functionReturnValue = false;

            try
            {
                //Save Trace Statistics - Enter Function
                if ((mobjDiagnostics !=  null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceEnter(MethodInfo.GetCurrentMethod());
                }

                //Default user is Unknown
                venmUserStatus = genmUserStatus.Unknown;

                //Get an Object to the CurrentIdentity in the Principal
                WindowsIdentity windowsIdentity = WindowsIdentity.GetCurrent();

                //Check to see if we could get a valid Principal Object
                if (windowsIdentity == null)
                {
                    //Could not get any CurrentUser, return the status
                    venmUserStatus = genmUserStatus.Inaccessible_User_Identity;

                    //Enume stat
                    if ((mobjDiagnostics !=  null && mobjDiagnostics.IsTraceOn))
                    {                   
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "WindowsIdentity.GetCurrent() -> Returned null -> Could NOT obtain the Current User Identity -> Abort and Return False", 0, 0, true, GalvoTra.genmTraceLineColor.TraceError);
                    }

                    //Leave
                    return false;
                }

                //Valid identity, so let's get Win OS Principal object
                WindowsPrincipal objPrincipal = new WindowsPrincipal(windowsIdentity);

                //Call IsInRole
                if (objPrincipal.IsInRole(WindowsBuiltInRole.Administrator))
                {
                    //Enume stat
                    if ((mobjDiagnostics !=  null && mobjDiagnostics.IsTraceOn))
                    {
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "objPrincipal.IsInRole(WindowsBuiltInRole.Administrator) == true");
                    }

                    //Check if the operating system supports UAC
                    if (Environment.OSVersion.Platform != PlatformID.Win32NT || Environment.OSVersion.Version.Major < 6)
                    {
                        //No UAC support, then it must be admin user
                        venmUserStatus = genmUserStatus.No_UAC_Admin;

                        //Enume stat
                        if ((mobjDiagnostics !=  null && mobjDiagnostics.IsTraceOn))
                        {
                            mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "OS does NOT support UAC (Older than Vista) -> User Is Admin -> venmUserStatus=" + venmUserStatus.ToString() + " -> Return True");
                        }
                    }
                    
                    else
                    {
                        //get whether or not the user is elevated - call local UDF
                        functionReturnValue = GetUserElevationStatus(true, windowsIdentity, ref venmUserStatus);
                    }

                    //Enume stat
                    if ((mobjDiagnostics !=  null && mobjDiagnostics.IsTraceOn))
                    {
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Return True");
                    }

                    return true;
                }

                //Local Admin Account is not in role
                else
                {
                    //Enume stat
                    if ((mobjDiagnostics !=  null && mobjDiagnostics.IsTraceOn))
                    {
                        mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "objPrincipal.IsInRole(WindowsBuiltInRole.Administrator) == false");
                    }

                    //Check if the operating system supports UAC
                    if (Environment.OSVersion.Platform != PlatformID.Win32NT || Environment.OSVersion.Version.Major < 6)
                    {
                        //No UAC support, then it must be a non-admin user
                        venmUserStatus = genmUserStatus.No_UAC_NonAdmin;

                        //Enume stat
                        if ((mobjDiagnostics !=  null && mobjDiagnostics.IsTraceOn))
                        {
                            mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Operating system does NOT support UAC (prior to Vista) -> User is NonAdmin -> venmUserStatus=" + venmUserStatus.ToString() + " -> Return False");
                        }

                        return false;
                    }
                    
                    else
                    {
                        //Operating system supports UAC
                        functionReturnValue = GetUserElevationStatus(false, windowsIdentity, ref venmUserStatus);

                        //Enume stat
                        if ((mobjDiagnostics !=  null && mobjDiagnostics.IsTraceOn))
                        {
                            mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "OS supports UAC -> GetUserElevationStatus Returned -> venmUserStatus=" + venmUserStatus.ToString() + " -> Return " + functionReturnValue.ToString());
                        }

                        return functionReturnValue;
                    }
                }
            }
            
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics !=  null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + err.ToString() + "]", 1, 0, true);                  
                }

                //Error - retrun false
                return false;
            }

            finally
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics !=  null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceExit(MethodInfo.GetCurrentMethod());
                }
            }
        }

        /// <summary>
        /// This function performs a default action on the taskbar button.
        /// </summary>
        /// <param name="hwndMSTaskListWClass"> Handle to the MSTaskListWClass window. </param>
        /// <param name="intMouseXCoord"> Mouse X Value. </param>
        /// <param name="intMouseYCoord"> Mouse Y Value. </param>
        /// <returns> True if the default action was performed. </returns>
        public bool TaskbarButtonDoDefaultAction(IntPtr hwndMSTaskListWClass, int intMouseXCoord, int intMouseYCoord)
        {
            bool blnRetVal = false;

            // Get the handle of the pointer to the thing derived from IAccessible
            IAccessible oAccessibleTaskbar = GetAccessibilityObjectFromHandle(hwndMSTaskListWClass);
            IAccessible oAccessibleTaskbarPoint = GetAccessibleTaskbarObject(oAccessibleTaskbar);

            // Get information about the object corresponding
            // to the point, which is superimposed on the taskbar
            object varHitTest = oAccessibleTaskbarPoint.accHitTest(intMouseXCoord, intMouseYCoord);


            //Fix the error -> Unable to cast object of type 'System.__ComObject' to type 'System.IConvertible'
            try
            {
                int intHitTest = (int)varHitTest;

                // get_accState returns the state bit flags. Parsing their text form back into a
                // uint throws when the result is null, and the catch then leaves the return value
                // false.
                uint uintState = uint.Parse(oAccessibleTaskbarPoint.get_accState(intHitTest).ToString());

                System.Text.StringBuilder sb = new System.Text.StringBuilder(100);

                // GetStateText is given only the popup bit of the state value. The default action
                // runs only when the resulting text equals STATE_TEXT_HASPOPUP, so other state
                // bits set on the button do not prevent it.
                GetStateText(uintState & (uint)AccessibleStates.HasPopup, sb, 100);

                if (sb.ToString().Equals(STATE_TEXT_HASPOPUP))
                {
                    // Brings the taskbar list to the foreground before the default action, so the
                    // action applies to the active window.
                    SetForegroundWindow(hwndMSTaskListWClass);
                    oAccessibleTaskbarPoint.accDoDefaultAction(intHitTest);
                    blnRetVal = true;
                }
            }

            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), $" -> Error: [{err.ToString()}]", 1, 0, true, GalvoTra.genmTraceLineColor.TraceError);
                }
            }

            return blnRetVal;
        }

        /// <summary>
        /// This function invalidates the rgn.
        /// </summary>
        /// <param name="hwndTarget"> Window Handle whose window region is to be invalidated </param>
        /// <param name="hRgn"> The handle to the invalidate rgn. </param>
        /// <param name="blnErase"> If set to true the background within the region is erased when the region is updated. </param>
        /// <returns> True on success. </returns>
        public bool InvalidateRgn_API(IntPtr hwndTarget, IntPtr hRgn, bool blnErase)
        {
            bool blnRetVal = false;

            try
            {
                //Call Win32API Declared funtion to invalidate the region
                blnRetVal = InvalidateRgn(hwndTarget, hRgn, blnErase);

                return blnRetVal;

            }

            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + err.ToString() + "]", 1, 0, true);
                }
                //Return to caller with failure
                return blnRetVal;
            }
        }
        #endregion

        #region .  BOOLEAN METHODS  .
        /// <summary>
        /// This function returns a true if an instance of the passed in executable is running on the Server.
        /// </summary>
        /// <param name="strExeFileName"> The file name of the executable. </param>
        /// <param name="hwndMainWindow"> Main Window Handle of the first running instance found. </param>
        /// <returns> Boolean. </returns>
        public bool IsExeRunning(string strExeFileName, ref IntPtr hwndMainWindow)
        {
            //Local
            string strModuleName = string.Empty;
            bool blnRetVal = false;

            try
            {
                //Default window handle
                hwndMainWindow = IntPtr.Zero;

                //Get the Processes running on this Server
                Process[] objProcesses = Process.GetProcesses();

                //Enumerate the processes
                foreach (Process p in objProcesses)
                {
                    try
                    {
                        //Get the NAme of the process
                        strModuleName = p.Modules[0].ModuleName;

                        if (strModuleName.ToUpper() == strExeFileName.ToUpper())
                        {
                            // Returns only the first match in enumeration order. Its
                            // MainWindowHandle can be zero when the process has no visible main
                            // window, even though the method returns true.
                            hwndMainWindow = p.MainWindowHandle;
                            blnRetVal = true;

                            break;
                        }
                    }

                    //One of the running process is exiting the application and the process id does not exist
                    catch
                    {
                    }
                }

                return blnRetVal;
            }

            //Error Trap
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error: [" + err.ToString() + "]", 5, 0, true, GalvoTra.genmTraceLineColor.TraceError);
                }

                return blnRetVal;
            }
        }

        /// <summary>
        /// This function returns a true if an Foxtrot.exe app instance is running on the Server.
        /// </summary>
        /// <param name="hwndFoxtrot"> Main Window Handle of the first running Foxtrot.exe instance. </param>
        /// <returns> Boolean. </returns>
        public bool IsFoxtrotExeRunning(ref IntPtr hwndFoxtrot)
        {
            bool blnRetVal = false;

            try
            {
                blnRetVal = IsExeRunning("Foxtrot.exe", ref hwndFoxtrot);
                return blnRetVal;
            }

            //Error Trap
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error: [" + err.ToString() + "]", 5, 0, true, GalvoTra.genmTraceLineColor.TraceError);
                }
                return blnRetVal;
            }
        }

        /// <summary>
        /// This function returns a true if an FoxtrotX.exe app instance is running on the Server.
        /// </summary>
        /// <param name="hwndFoxtrotX"> Main Window Handle of the first running FoxtrotX.exe instance. </param>
        /// <returns> Boolean. </returns>
        public bool IsFoxtrotXExeRunning(ref IntPtr hwndFoxtrotX)
        {
            bool blnRetVal = false;

            try
            {
                blnRetVal = IsExeRunning("FoxtrotX.exe", ref hwndFoxtrotX);
                return blnRetVal;
            }

            //Error Trap
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error: [" + err.ToString() + "]", 5, 0, true, GalvoTra.genmTraceLineColor.TraceError);
                }
                return blnRetVal;
            }
        }

        /// <summary>
        /// This function returns a true if a window captioned Foxtrot64 exists.
        /// </summary>
        /// <param name="hwndFoxtrot64"> Handle of the Foxtrot64 window. </param>
        /// <returns> Boolean. </returns>
        public bool IsFoxtrot64ExeRunning(ref IntPtr hwndFoxtrot64)
        {
            bool blnRetVal = false;

            try
            {
                //Default window handle
                hwndFoxtrot64 = IntPtr.Zero;

                //Find the window by its caption
                blnRetVal = FindWindow(null, "Foxtrot64", ref hwndFoxtrot64);

                return blnRetVal;
            }

            //Error Trap
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error: [" + err.ToString() + "]", 5, 0, true, GalvoTra.genmTraceLineColor.TraceError);
                }
                return blnRetVal;
            }
        }

        /// <summary>
        /// This function checks if the passed url is ftp.
        /// </summary>
        /// <param name="strURL"> The URL to check. </param>
        /// <returns> True if the URL is an absolute ftp URL. </returns>
        public bool IsFTP(string strURL)
        {
            bool functionReturnValue = false;

            try
            {
                Uri ftpUrl;

                //Try Create the Uri
                if (Uri.TryCreate(strURL, UriKind.Absolute, out ftpUrl))
                {
                    //Only the ftp scheme
                    if (ftpUrl.Scheme == Uri.UriSchemeFtp)
                    {
                        functionReturnValue = true;
                    }
                }
            }

            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error: [" + err.ToString() + "]", 5, 0, true, GalvoTra.genmTraceLineColor.TraceError);
                }
                return false;
            }

            return functionReturnValue;
        }

        /// <summary>
        /// This function determines whether the passed in window handle <paramref name="hwndTarget"/> is minimized.
        /// </summary>
        /// <param name="hwndTarget"> Window handle whose minimized status is to be determined. </param>
        /// <returns> True if the window is minimized. </returns>
        public bool IsIconic_API(IntPtr hwndTarget)
        {
            bool blnRetVal = false;
            try
            {
                //Call Win32API Declared funtion to check whether the window is minimized.
                blnRetVal = IsIconic(hwndTarget);

                return blnRetVal;

            }
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), " -> Error: [" + err.ToString() + "]", 1, 0, true);
                }
                //Return to caller with failure
                return blnRetVal;
            }
        }

        /// <summary>
        /// This function determines if the passed in point is on any available screen.
        /// </summary>
        /// <param name="intX"> X Coordinate. </param>
        /// <param name="intY"> Y Coordinate. </param>
        /// <returns> True if the point lies on any screen. </returns>
        public bool IsPointOnAnyScreen(int intX, int intY)
        {
            Screen[] allScreens = Screen.AllScreens;

            //Default
            bool blnRetVal = false;

            try
            {
                foreach (Screen scrn in allScreens)
                {
                    // Bounds includes the taskbar area. Contains treats the right and bottom edges
                    // as exclusive, so x equal to Left + Width is off that screen.
                    Point ptCheck = new Point(intX, intY);

                    if (scrn.Bounds.Contains(ptCheck))
                    {
                        blnRetVal = true;
                        break;
                    }
                }

                return blnRetVal;
            }

            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Error: [" + err.ToString() + "]", 5, 0, true, GalvoTra.genmTraceLineColor.TraceError);
                }

                return blnRetVal;
            }
        }

        /// <summary>
        /// This function determines whether the workstation is unlocked.
        /// </summary>
        /// <returns> True if the input desktop could be opened (workstation unlocked). </returns>
        public bool IsWorkstationUnlocked()
        {

            //Local
            bool blnRetVal = false;

            try
            {
                // Opening the input desktop fails while the workstation is locked or the secure
                // desktop is showing. That failure is used as the locked signal, so any other
                // cause of failure also reports the workstation as locked.
                IntPtr inputDesktop = OpenInputDesktop(0, false, 0);

                if (inputDesktop != (IntPtr)0)
                {
                    // The handle is closed straight away because only the success of opening it
                    // matters. Without this, a desktop handle would leak on every call.
                    CloseDesktop(inputDesktop);

                    blnRetVal = true;
                }

                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(), "Return => " + blnRetVal.ToString());
                }
                return blnRetVal;
            }
            catch (Exception err)
            {
                //Save Trace Statistics - Exit Function
                if ((mobjDiagnostics != null && mobjDiagnostics.IsTraceOn))
                {
                    mobjDiagnostics.AddTraceItem(MethodInfo.GetCurrentMethod(),  " -> Error: [" + err.ToString() + "] -> Return => False", 0, 0, true, GalvoTra.genmTraceLineColor.TraceError);
                }

                return false;
            }
        }

        #endregion
    }
}
