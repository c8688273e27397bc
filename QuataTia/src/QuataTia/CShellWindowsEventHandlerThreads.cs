using System;
using System.Threading;
using System.Reflection;
using GalvoTra;
using DraveVik;
using EvlaRo;
using SHDocVw;

namespace QuataTia
{
    /// <summary>
    /// A keyed collection of shell-window listener threads. Keys combine the event type with the
    /// window cookie. The collection relays each listener's event to its own subscribers, and it
    /// stops the registered listener for a window when that window is revoked.
    /// </summary>
    public class CShellWindowsEventHandlerThreads : CGeneric_Collection
    {
        #region [ Constants(s) ]
        private const string mstrWINDOW_REGISTERED_KEY_PREFIX = "WINDOW_REGISTERED_";
        private const string mstrWINDOW_REVOKED_KEY_PREFIX = "WINDOW_REVOKED_";
        #endregion

        #region [ Event Handler(s) ] (Class -e.g. CShellWindowsEventHandlerThread- -> Collection -Here- -> Client App)
        /// <summary>
        /// Customizable Event Handler raised by CShellWindowsEventHandlerThread -> Completed WindowRegistered() method execution.
        /// Signals WindowRegistered Event in our Browser Automation Wrapper classes to execute WindowAutomationRegistered() method in our Browser Automation Wrapper class.
        /// </summary>
        /// <param name="intCookie">An unsigned int that is the eventual Cookie ID of the registered Shell Window that Raised the Registered Event</param>
        /// <param name="objWebBrowser">The SHDocVw.WebBrowser Object that was passed into WindowRegistered() method, which uses it to retrieve the unsigned int Cookie</param>
        /// <param name="blnKeepThreadAlive">Flag that needs to be read in our Browser Automation Wrapper class before calling WindowAutomationRegistered() method,
        ///  -> Because it will control the graceful shutdown of the Browser Automation Wrapper class's ShellWindowsEventHandlerThread for the registered Shell Window</param>
        public event DShellWindowsEvent_WindowRegistered WindowRegistered;
        /// <summary>
        /// Customizable Event Handler raised by CShellWindowsEventHandlerThread -> Completed WindowRevoked() method execution.
        /// Signals WindowRevoked Event in our Browser Automation Wrapper classes to execute WindowAutomationRevoked() method in our Browser Automation Wrapper class.
        /// </summary>
        public event DShellWindowsEvent_WindowRevoked WindowRevoked;
        #endregion

        #region [ Propertie(s) ]
        public CDiag Diagnostics
        {
            get { return mobjDiagnostics; }
            set
            {
                mobjDiagnostics = value;

                // Setting Diagnostics also pushes the new value to every listener already held, so
                // they trace the same way as the collection. Listeners added later get it in
                // AddSTAEventHandler.
                foreach (CShellWindowsEventHandlerThread objShellWindowsEventHandlerThread in this)
                {
                    objShellWindowsEventHandlerThread.Diagnostics = value;
                }
            }
        }

        #endregion

        #region [ Member Variable(s) ]
        /// <summary>
        /// Reference to our CShellWindowsEventHandlerThread.WindowRegistered Sub Procedure Delegate Instance Variable that we need to ASSIMILATE in our CShellWindowsEventHandlerThreads.AddSTAEventHandler() method
        ///  -> Where we will then subscribe 
        /// </summary>
        private DShellWindowsEvent_WindowRegistered mobjWindowRegisteredSTAHandler;
        /// <summary>
        /// Reference to our CShellWindowsEventHandlerThread.WindowRevoked Sub Procedure Delegate Instance Variable that we need to ASSIMILATE in our CShellWindowsEventHandlerThreads.AddSTAEventHandler() method
        ///  -> Where we will then subscribe 
        /// </summary>
        private DShellWindowsEvent_WindowRevoked mobjWindowRevokedSTAHandler;

        private bool mblnDisposedValue;
        #endregion

        #region [ Constructor(s) / Destructor(s) / Dispose() method ]
        public CShellWindowsEventHandlerThreads()
        {
            try
            {
                #region [ Create New Instances of all Delegate Instance Variables ]
                // The two delegates are created once per collection and shared by every listener
                // it holds. After Dispose they are null, and the removal methods check for null
                // before unsubscribing.
                mobjWindowRegisteredSTAHandler = new DShellWindowsEvent_WindowRegistered(HandleWindowRegisteredSTA);
                mobjWindowRevokedSTAHandler = new DShellWindowsEvent_WindowRevoked(HandleWindowRevokedSTA);
                #endregion
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
            }
        }

        /// <summary>
        /// Description:
        /// Method used to clear up all objects/variables used by this object before it is destroyed.
        /// Part of the the dispose pattern, this method fires once the object is marked for destruction,
        /// preferably when it has been explicitly called via the Dispose() method, but if not then the runtime
        /// will handle it once Garbage Collection occurs.
        /// </summary>
        /// <param name="blnDisposing">determines whether this function was called explicitly via the Dispose() method,
        /// or whether it is being called by the runtime once Garbage Collection occurs.</param>
        protected virtual void Dispose(bool blnDisposing)
        {
            genmTraceLineColor enmTraceLineColor;

            try
            {
                enmTraceLineColor = genmTraceLineColor.mcintLINECOLOR_BLACK;

                if (mblnDisposedValue == false)
                {
                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                    {
                        mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, enmTraceLineColor);

                        if (blnDisposing == true)
                        {
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnDisposing = True -> Explicitly called programmatically", 0, 0, false, enmTraceLineColor);
                        }
                        else
                        {
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnDisposing = False -> Called by Garbage Collection via Finalize() method", 0, 0, false, enmTraceLineColor);
                        }
                    }

                    // True makes every child unsubscribe and be disposed before the collection is
                    // emptied; the finalizer leaves the children to their own finalizers.
                    if (blnDisposing == true)
                    {
                        ClearCollection(true);  // -> True because we want ClearCollection() to Dispose() all objects in our CShellWindowsEventHandlerThreads Collection
                    }

                    #region [ Clear Member Variable(es) ]
                    // The handlers are cleared after the children are removed, because removal
                    // needs them to unsubscribe.
                    mobjWindowRegisteredSTAHandler = null;
                    mobjWindowRevokedSTAHandler = null;
                    #endregion

                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                    {
                        mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, enmTraceLineColor);
                    }

                    // Diagnostics is dropped only after the exit trace above has been written.
                    // Later calls on this object stop tracing.
                    mobjDiagnostics = null;
                }

                // This is set even on a repeat call, so a second Dispose, or the finalizer after
                // an explicit Dispose, does nothing.
                mblnDisposedValue = true;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
            }
        }

        public void Dispose()
        {
            try
            {
                Dispose(true);
                // Runs only after Dispose(true) returns. The finalizer is then skipped because
                // cleanup has already been done.
                GC.SuppressFinalize(this);
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
            }
        }

        ~CShellWindowsEventHandlerThreads()
        {
            try
            {
                // Reached only when Dispose was never called explicitly. The children are still
                // removed and disposed on the finalizer thread.
                Dispose(false);
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
            }
        }
        #endregion

        #region [ Public Method(s) ]
        /// <summary>
        /// Attaches this collection's handler to the listener that matches its event type, then
        /// stores the listener under its generated key. Null or unsupported listeners are ignored.
        /// Errors are traced, not thrown.
        /// </summary>
        public void AddSTAEventHandler(CShellWindowsEventHandlerThread objShellWindowsEventHandlerThread)
        {
            genmTraceLineColor enmTraceLineColor;
            string strUniqueCollectionKey;

            enmTraceLineColor = genmTraceLineColor.mcintLINECOLOR_BLACK;
            strUniqueCollectionKey = "";

            try
            {
                if (objShellWindowsEventHandlerThread == null)
                {
                    return;
                }

                // Diagnostics is handed to the listener before anything else, so its own traces
                // follow the collection's tracing from the moment it is added.
                objShellWindowsEventHandlerThread.Diagnostics = mobjDiagnostics;

                strUniqueCollectionKey = GenerateCollectionKey(objShellWindowsEventHandlerThread.Cookie,
                    objShellWindowsEventHandlerThread.ShellWindowsEventType);

                // The key is stored on the listener itself as well as used for the collection
                // entry, so the two always agree.
                objShellWindowsEventHandlerThread.Key = strUniqueCollectionKey;

                // An empty key is produced only for an event type other than registered or
                // revoked. Such a listener is neither subscribed nor added.
                if (strUniqueCollectionKey == "")
                {
                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                    {
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), objShellWindowsEventHandlerThread.ShellWindowsEventType.ToString() + "Cookie(" + objShellWindowsEventHandlerThread.Cookie + "): " +
                            "FAILED to generate Unique Collection Key -> ABORT Adding object to Collection", 1, 0, true, genmTraceLineColor.mcintLINECOLOR_RED_BOLD);
                    }

                    return;
                }

                switch (objShellWindowsEventHandlerThread.ShellWindowsEventType)
                {
                    case genmShellWindowsEventType.mcenmWINDOW_REGISTERED:
                        // The same delegate instance is stored in a field so that the -= calls in
                        // RemoveByIndex and RemoveByStringKey detach exactly what was attached
                        // here. A fresh delegate made at removal time would also match, but the
                        // shared field keeps add and remove tied to one object.
                        objShellWindowsEventHandlerThread.WindowRegistered += mobjWindowRegisteredSTAHandler;
                        break;

                    case genmShellWindowsEventType.mcenmWINDOW_REVOKED:
                        objShellWindowsEventHandlerThread.WindowRevoked += mobjWindowRevokedSTAHandler;
                        break;

                    // An unsupported type returns before Add. The listener stays outside the
                    // collection and has no handler of ours attached.
                    default:    // ABORT -> Unsupported Event Type!
                        if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                        {
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), objShellWindowsEventHandlerThread.ShellWindowsEventType.ToString() + "Cookie(" + objShellWindowsEventHandlerThread.Cookie + "): " +
                                "Unsupported Event Type -> ABORT Adding object to Collection", 1, 0, true, genmTraceLineColor.mcintLINECOLOR_RED_BOLD);
                        }
                        return;
                }

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceDivider("*", 1, 100);
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), objShellWindowsEventHandlerThread.ShellWindowsEventType.ToString() + " -> Cookie(" + objShellWindowsEventHandlerThread.Cookie + "): " +
                        "Add to Collection using Key -> '" + strUniqueCollectionKey + "'", 1, 0, false, enmTraceLineColor);
                    mobjDiagnostics.AddTraceDivider("*", 1, 100);
                }

                // Adding happens last, after the subscription, so every listener in the collection
                // already has our handler attached.
                Add(objShellWindowsEventHandlerThread, strUniqueCollectionKey);
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 1, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
            }
        }

        /// <summary>
        /// Clears our CShellWindowsEventHandlerThreads Collection -> Optionally removes and Dispose() of all objects in Collection -> Clears Collection
        /// </summary>
        /// <param name="blnDisposeChildObjects">Parameter that determines whether or not to Dispose() of all objects in our Collection.</param>
        public void ClearCollection(bool blnDisposeChildObjects)
        {
            try
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod());
                }

                if (blnDisposeChildObjects)
                {
                    // Each pass removes one item, using Count as the position. The loop ends when
                    // the collection reports it is empty.
                    while (Count > 0)
                    {
                        RemoveByIndex(Count);
                    }
                }

                // When blnDisposeChildObjects is false, items are dropped here without being
                // unsubscribed or disposed.
                Clear();
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
            }
            finally
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod());
                }
            }
        }

        /// <summary>
        /// Returns null when no item exists at this position or when the lookup throws.
        /// </summary>
        public CShellWindowsEventHandlerThread Item(int intPositionIndex)
        {
            try
            {
                if (ItemExists(intPositionIndex))
                {
                    return (CShellWindowsEventHandlerThread)get_ItemByIndex(intPositionIndex);
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
                return null;
            }
        }

        /// <summary>
        /// Returns null when the key is absent or when the lookup throws.
        /// </summary>
        public CShellWindowsEventHandlerThread ItemByStrKey(string strKey)
        {
            try
            {
                if (ItemExists(strKey))
                {
                    return (CShellWindowsEventHandlerThread)get_ItemByKey(strKey);
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
                return null;
            }
        }

        /// <summary>
        /// Removes CShellWindowsEventHandlerThread object (e.g. by Integer Cookie and CShellWindowsEventType = WINDOW_REGISTERED or WINDOW_REVOKED passed in) from our
        ///  CShellWindowsEventHandlerThreads Collection.
        /// </summary>
        /// <param name="intCookie">The Cookie ID of the object you wish to remove from our Collection </param>
        /// <param name="venmShellWindowsEventType">The Event Type of the object you wish to remove from our Collection</param>
        /// <returns>True/False</returns>
        public bool RemoveItem(int intCookie, genmShellWindowsEventType venmShellWindowsEventType)
        {
            bool blnReturn;
            string strKey;

            blnReturn = false;
            strKey = "";

            try
            {
                // An unsupported event type gives an empty key, which matches no entry, so this
                // returns false.
                strKey = GenerateCollectionKey(intCookie, venmShellWindowsEventType);

                blnReturn = RemoveByStringKey(strKey);

                return blnReturn;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
                return blnReturn;
            }
        }

        /// <summary>
        /// Overloaded method -> Removes CShellWindowsEventHandlerThread object (e.g. by Position Index passed in) from our
        ///  CShellWindowsEventHandlerThreads Collection
        /// </summary>
        /// <param name="intPositionIndex">The index based position (not the optional Key id since the Add() method by design will take the CShellWindowsEventHandlerThread.Key [if supplied]) 
        /// of the CShellWindowsEventHandlerThread object you wish to remove from Collection</param>
        /// <returns>True/False</returns>
        public bool RemoveByIndex(int intPositionIndex)
        {
            // Unsubscribes, disposes and removes the listener at this position. Returns false when
            // nothing is there.
            CShellWindowsEventHandlerThread objThread;
            bool blnReturn;

            objThread = null;
            blnReturn = false;

            try
            {
                objThread = ShellWindowsEventHandlerThread(intPositionIndex);

                if (objThread != null)
                {
                    switch (objThread.ShellWindowsEventType)
                    {
                        case genmShellWindowsEventType.mcenmWINDOW_REGISTERED:
                            if (mobjWindowRegisteredSTAHandler != null)
                            {
                                objThread.WindowRegistered -= mobjWindowRegisteredSTAHandler;
                            }
                            break;

                        case genmShellWindowsEventType.mcenmWINDOW_REVOKED:
                            if (mobjWindowRevokedSTAHandler != null)
                            {
                                objThread.WindowRevoked -= mobjWindowRevokedSTAHandler;
                            }
                            break;

                        default:
                            break;
                    }

                    // Unsubscribing comes before Dispose, so an event the listener raises while
                    // shutting down no longer reaches this collection. Dispose comes before the
                    // removal, so the entry is taken out only after its listener is stopped.
                    objThread.Dispose();
                    objThread = null;

                    RemoveAt(intPositionIndex);

                    blnReturn = true;
                }

                return blnReturn;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
                return blnReturn;
            }
            finally
            {
                objThread = null;
            }
        }

        /// <summary>
        /// Overloaded method -> Removes CShellWindowsEventHandlerThread object (e.g. by Key passed in) from our
        ///  CShellWindowsEventHandlerThreads Collection
        /// </summary>
        /// <param name="strKey">Key of the CShellWindowsEventHandlerThread object e.g. in "WINDOW_REGISTERED_" + intCookie...(CookieID of C# object that targeted the Registered Shell Window passed into our WindowAutomationRegistered() method in our Browser Automation Wrapper class)</param>
        /// <returns>True/False</returns> 
        /// 
        /// <remarks>
        /// Generally this is the first attempt you would make to remove a CShellWindowsEventHandlerThread [that you already know the Collection Key for]
        /// -> So you don't have to iterate through the CShellWindowsEventHandlerThreads Collection to find it and make many calls into the CShellWindowsEventHandlerThreads.ShellWindowsEventHandlerThread() property procedures
        /// </remarks>
        public bool RemoveByStringKey(string strKey)
        {
            CShellWindowsEventHandlerThread objThread;
            bool blnReturn;

            objThread = null;
            blnReturn = false;

            try
            {
                if (ItemExists(strKey))
                {
                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                    {
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Found CShellWindowsEventHandlerThread(" + strKey + ") -> Stop Thread and Remove object from Collection");
                    }

                    objThread = ShellWindowsEventHandlerThread(strKey);

                    if (objThread != null)
                    {
                        switch (objThread.ShellWindowsEventType)
                        {
                            case genmShellWindowsEventType.mcenmWINDOW_REGISTERED:
                                if (mobjWindowRegisteredSTAHandler != null)
                                {
                                    // Same order as RemoveByIndex: detach our handler, then
                                    // dispose the listener, then drop the key.
                                    objThread.WindowRegistered -= mobjWindowRegisteredSTAHandler;
                                }
                                break;

                            case genmShellWindowsEventType.mcenmWINDOW_REVOKED:
                                if (mobjWindowRevokedSTAHandler != null)
                                {
                                    objThread.WindowRevoked -= mobjWindowRevokedSTAHandler;
                                }
                                break;

                            default:
                                break;
                        }

                        objThread.Dispose();
                        objThread = null;

                        // The listener is already disposed when this runs. The return value
                        // reflects only whether the key was removed.
                        blnReturn = Remove(strKey);
                    }
                }
                else
                {
                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                    {
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "CShellWindowsEventHandlerThread(" + strKey + ") does NOT exist -> Abort!");
                    }
                }

                return blnReturn;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
                return blnReturn;
            }
            finally
            {
                // Runs on every path, including when the key was missing, so each attempt leaves a
                // success or failure line in the trace.
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    if (blnReturn == true)
                    {
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Successfully Removed CShellWindowsEventHandlerThread(" + strKey + ")");
                    }
                    else
                    {
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Failed to Remove CShellWindowsEventHandlerThread(" + strKey + ")");
                    }
                }

                objThread = null;
            }
        }

        /// <summary>
        /// Returns CShellWindowsEventHandlerThread object by Position Index
        /// </summary>
        /// <param name="intPositionIndex">Positon Index of CShellWindowsEventHandlerThread object in Collection</param>
        /// <returns>CShellWindowsEventHandlerThread object or null if object does NOT exist in Collection with that Position Index passed in</returns>
        public CShellWindowsEventHandlerThread ShellWindowsEventHandlerThread(int intPositionIndex)
        {
            try
            {
                if (ItemExists(intPositionIndex))
                {
                    return (CShellWindowsEventHandlerThread)get_ItemByIndex(intPositionIndex);
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
                return null;
            }
        }

        /// <summary>
        /// Returns CShellWindowsEventHandlerThread or null if object does NOT exist in our CShellWindowsEventHandlerThreads Collection
        /// </summary>
        /// <param name="strKey">Key of the CShellWindowsEventHandlerThread object e.g. in "WINDOW_REGISTERED_" + intCookie...(CookieID of C# object that targeted the Registered Shell Window passed into our WindowAutomationRegistered() method in our Browser Automation Wrapper class)</param>
        /// <returns>CShellWindowsEventHandlerThread object or null if object does NOT exist in Collection with that Key passed in</returns>
        public CShellWindowsEventHandlerThread ShellWindowsEventHandlerThread(string strKey)
        {
            try
            {
                if (ItemExists(strKey))
                {
                    return (CShellWindowsEventHandlerThread)get_ItemByKey(strKey);
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
                return null;
            }
        }

        /// <summary>
        /// Builds the collection key from the event type prefix and the cookie. For example, cookie
        /// 42 gives "WINDOW_REGISTERED_42" for a registered listener and "WINDOW_REVOKED_42" for a
        /// revoked one, so both listeners for one window can sit in the collection together. Any
        /// other event type gives an empty string.
        /// </summary>
        private string GenerateCollectionKey(int intCookie, genmShellWindowsEventType venmShellWindowsEventType)
        {
            string strReturn;

            strReturn = "";

            try
            {
                switch (venmShellWindowsEventType)
                {
                    case genmShellWindowsEventType.mcenmWINDOW_REGISTERED:
                        strReturn = mstrWINDOW_REGISTERED_KEY_PREFIX + intCookie.ToString();
                        break;

                    case genmShellWindowsEventType.mcenmWINDOW_REVOKED:
                        strReturn = mstrWINDOW_REVOKED_KEY_PREFIX + intCookie.ToString();
                        break;

                    default:
                        strReturn = "";
                        break;
                }

                return strReturn;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
                return strReturn;
            }
        }
        #endregion

        #region [ Event Handler(s) / Method(s) ]
        /// <summary>
        /// Relays a registered-window event from a listener to this collection's WindowRegistered
        /// subscribers.
        /// </summary>
        private void HandleWindowRegisteredSTA(int intCookie, ref WebBrowser objWebBrowser, ref bool blnKeepThreadAlive)
        {
            genmTraceLineColor enmTraceLineColor;

            enmTraceLineColor = genmTraceLineColor.mcintLINECOLOR_BLACK;

            try
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    // The apartment state of the raising thread is logged, because this handler
                    // runs on the listener's thread and not on the thread that created the
                    // collection.
                    mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie + ")" + " -> Thread = " + Thread.CurrentThread.GetApartmentState().ToString(), 2, enmTraceLineColor);

                    if (objWebBrowser == null)
                    {
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie + ")" + " -> objWebBrowser == null", 2, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                    }
                    else
                    {
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie + ")" + " -> objWebBrowser != null", 2, 0, false, enmTraceLineColor);
                    }

                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie + ")" + " -> RaiseEvent -> WindowRegistered", 2, 0, false, enmTraceLineColor);
                }

                // Both arguments are passed by ref. Whatever a client subscriber writes to
                // blnKeepThreadAlive or objWebBrowser flows back through this handler to the
                // raising listener thread, which uses the flag to decide whether to keep running.
                WindowRegistered(intCookie, ref objWebBrowser, ref blnKeepThreadAlive);
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie + ")" + " -> Error: [" + ex.ToString() + "]", 2, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
            }
            finally
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie + ")", 2, enmTraceLineColor);
                }
            }
        }

        /// <summary>
        /// Relays a revoked-window event from a listener to this collection's subscribers, then
        /// removes the registered listener for the same cookie.
        /// </summary>
        private void HandleWindowRevokedSTA(int intCookie)
        {
            genmTraceLineColor enmTraceLineColor;

            enmTraceLineColor = genmTraceLineColor.mcintLINECOLOR_BLACK;

            try
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie + ")", 2, enmTraceLineColor);
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie + ")" + " -> RaiseEvent -> WindowRevoked", 2, 0, false, enmTraceLineColor);
                }

                // The client is told about the close before the matching registered listener is
                // disposed, so its handlers still run while that listener exists.
                DShellWindowsEvent_WindowRevoked objWindowRevoked = WindowRevoked;
                if (objWindowRevoked != null)
                {
                    objWindowRevoked(intCookie);
                }

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie + ")" + " -> Bef Call -> RemoveItem(" + intCookie +
                        ", WindowRegistered) -> To Stop STA Thread and Dispose of Thread Object", 2, 0, false, enmTraceLineColor);
                }

                // Closing a window stops the listener that watched it open. The revoke handler
                // removes the WINDOW_REGISTERED entry for the same cookie, not its own
                // WINDOW_REVOKED entry, so the revoked-window listener stays in the collection.
                if (RemoveItem(intCookie, genmShellWindowsEventType.mcenmWINDOW_REGISTERED))
                {
                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                    {
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie + ")" + " -> Aft Call -> RemoveItem(" + intCookie +
                            ", WindowRegistered) -> SUCCESSFULLY Stopped and Disposed STA Thread Object!", 2, 0, false, enmTraceLineColor);
                    }

                }
                else
                {
                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                    {
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie + ")" + " -> Aft Call -> RemoveItem(" + intCookie +
                            ", WindowRegistered) -> FAILED to Stop and Dispose STA Thread Object!", 2, 0, false, enmTraceLineColor);
                    }
                }
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie + ")" + " -> Error: [" + ex.ToString() + "]", 2, 0, true, genmTraceLineColor.mcintLINECOLOR_RED);
                }
            }
            finally
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
                {
                    mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie + ")", 2, enmTraceLineColor);
                }
            }
        }
        #endregion
    }
}
