/*
 * Runs one shell-window event, a registration or a revocation, on a background STA thread of its
 * own and, when a registration handler asks to keep that thread, holds it blocked on a monitor
 * until it is released. StartSTAThread creates and starts the worker, then polls mblnProcessing
 * while pumping Windows messages, for up to 60000 ms. ThreadWorker raises WindowRegistered or
 * WindowRevoked, clears that flag, and then either returns or waits on mobjLockObject. StopThread,
 * called directly or from Dispose, waits for the flag to clear, pulses the lock if the worker is
 * parked, waits up to 300 ms for the thread to end and then aborts it. The coordination flags are
 * plain bool fields that the caller thread and the worker thread both read and write, and the
 * browser left by a registration handler goes into a static field that every instance shares.
 */
using System;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using EvlaRo;
using GalvoTra;
using FTTimer;
using SHDocVw;

namespace QuataTia
{
    [ComVisible(true)]
    public partial class CShellWindowsEventHandlerThread
    {
        /// <summary>
        /// The collection that ThreadWorker reads the newest window from on a registration event.
        /// It is set once in the constructor and cleared by Dispose.
        /// </summary>
        private ShellWindows mobjShellWindows;
        /// <summary>
        /// Created anew by each StartSTAThread call. StopThread reads its ThreadState to decide
        /// whether there is anything left to wait for or abort.
        /// </summary>
        private Thread mobjThread;
        /// <summary>
        /// Static, so every instance writes to and clears the same slot. Only the browser from the
        /// most recent WindowRegistered worker is kept, and Dispose on any instance sets it to null
        /// for all of them.
        /// </summary>
        private static SHDocVw.WebBrowser mobjBrowser;        

        /// <summary>
        /// The monitor that a parked worker waits on and that StopThread pulses to release it.
        /// Dispose sets it to null only after StopThread has run, because Monitor.Enter on a null
        /// reference throws and the parked worker could not be pulsed.
        /// </summary>
        private object mobjLockObject;
        /// <summary>
        /// Held only for callers through Key; nothing in this code reads it.
        /// </summary>
        private string mstrKey;
        /// <summary>
        /// Set to true as the first step of StartSTAThread. It stays true until the worker has
        /// finished raising its event and cleared it. StartSTAThread and WaitToFinishWork both poll
        /// it, and each resets it to false in its finally block if their timeout ran out first.
        /// </summary>
        private bool mblnProcessing;
        /// <summary>
        /// Chooses which event ThreadWorker raises. A value other than WindowRegistered or
        /// WindowRevoked matches no case, leaves the keep-alive flag false, and the worker simply
        /// ends.
        /// </summary>
        private genmShellWindowsEventType mvenmShellWindowsEventType;
        /// <summary>
        /// Passed to the event handlers and written into every trace line, so one worker's trace
        /// entries can be told apart from another's.
        /// </summary>
        private int mintCookie;
        /// <summary>
        /// True from just before the worker blocks on mobjLockObject until it wakes or leaves the
        /// wait. StartSTAThread returns this value, and StopThread reads it to decide whether a
        /// pulse is needed.
        /// </summary>
        private bool mblnWorkerEnteredWaitState;
        /// <summary>
        /// Once it is true, Dispose skips its cleanup, so repeated Dispose calls and a later
        /// finalizer run do nothing more.
        /// </summary>
        private bool mblnDisposedValue;
        /// <summary>
        /// Raised on the worker STA thread with the browser and the keep-alive flag passed by ref.
        /// Setting the flag to true is what keeps the worker parked after the handler returns.
        /// </summary>
        public event DShellWindowsEvent_WindowRegistered WindowRegistered;
        /// <summary>
        /// Raised on the worker STA thread with only the cookie. The worker ends after this event
        /// whatever the handler does.
        /// </summary>
        public event DShellWindowsEvent_WindowRevoked WindowRevoked;

        //---------------------------------------------------------------
        //---------------------------------------------------------------
        public CDiag Diagnostics
        {
            get
            {
                return mobjDiagnostics;
            }
            set
            {
                mobjDiagnostics = value;
            }
        }
        //---------------------------------------------------------------
        //---------------------------------------------------------------             
        
        //---------------------------------------------------------------
        //---------------------------------------------------------------
        public int Cookie
        {
            get
            {
                return mintCookie;
            }
            set
            {
                // The worker lambda reads mintCookie when the new thread actually runs, not when
                // StartSTAThread creates it. A change made between those two moments reaches the
                // handler, and any later change shows up in later trace text.
                mintCookie = value;
            }
        }
        //---------------------------------------------------------------
        //---------------------------------------------------------------     

        //---------------------------------------------------------------
        //---------------------------------------------------------------
        public string Key
        {
            get
            {
                return mstrKey;
            }
            set
            {
                mstrKey = value;
            }
        }
        //---------------------------------------------------------------
        //---------------------------------------------------------------
        
        //---------------------------------------------------------------
        //---------------------------------------------------------------
        public genmShellWindowsEventType ShellWindowsEventType
        {
            get
            {
                return mvenmShellWindowsEventType;
            }
            set
            {
                // ThreadWorker reads this field in its switch statement. Changing it before the
                // worker gets there changes which event is raised, and trace lines written
                // afterwards show the new value.
                mvenmShellWindowsEventType = value;
            }
        }
        //--------------------------------------------------------------- 

        //---------------------------------------------------------------
        //---------------------------------------------------------------
        public CShellWindowsEventHandlerThread(ShellWindows objShellWindows, genmShellWindowsEventType venmShellWindowsEventType, int intCookie, CDiag objDiagnostics)
        {
            // Only stores the inputs and creates the lock object; no thread exists until
            // StartSTAThread is called. An exception here is traced rather than thrown, which can
            // leave some fields unset.
            try
            {
                mobjShellWindows = objShellWindows;
                // Assigned before the remaining steps so that the catch block below can already
                // write to the trace.
                mobjDiagnostics = objDiagnostics;
                mintCookie = intCookie;

                mvenmShellWindowsEventType = venmShellWindowsEventType;
                //----------------------------------------------------
                // "STA Thread" Instantiation:
                //----------------------------------------------------
                mobjLockObject = new object();
                //----------------------------------------------------
                // To Avoid the (eg) WebBrowser_V1_OnQuit Event from being 
                // raised AGAIN for the SAME Cookie/item:
                //----------------------------------------------------
                mblnProcessing = false;

                // Starts out false because no worker exists yet. StartSTAThread returns false
                // unless ThreadWorker sets this flag to true.
                mblnWorkerEnteredWaitState = false;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.Critical);
                    }
                }
            }
        }
        //---------------------------------------------------------------
        //---------------------------------------------------------------   

        //---------------------------------------------------------------
        //---------------------------------------------------------------
        protected virtual void Dispose(bool blnDisposing)
        {
            genmTraceLineColor venmTraceLineColor = genmTraceLineColor.NoColor;

            try
            {
                // The whole cleanup runs only on the first call. A later call falls straight
                // through to set the disposed flag again.
                if (!mblnDisposedValue)
                {
                    if (mobjDiagnostics != null)
                    {
                        if (mobjDiagnostics.IsTraceOn)
                        {
                            mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ")");

                            if (blnDisposing == true)
                            {
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> blnDisposing = True -> Explicitly called programmatically");
                            }
                            else
                            {
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> blnDisposing = False -> Called by Garbage Collection via Finalize() method");
                            }
                        }
                    }

                    // StopThread must run before mobjLockObject and mobjThread are set to null,
                    // because it pulses the lock and reads the thread state. With the opposite
                    // order, the pulse would throw inside StopThread and a parked worker would
                    // never be released.
                    if (mobjThread != null)
                    {
                        StopThread();
                    }

                    // This clears the shared static browser for every instance, not only for this
                    // one.
                    mobjBrowser = null;
                    mobjThread = null;
                    mobjShellWindows = null;
                    mobjLockObject = null;

                    if (mobjDiagnostics != null)
                    {
                        if (mobjDiagnostics.IsTraceOn)
                        {
                            mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ")");
                        }
                    }

                    // Cleared last so that the exit trace just above could still be written.
                    mobjDiagnostics = null;
                }
            // This line sits outside the if block, so it runs on every call. If the cleanup
            // throws, control jumps to the catch first, the flag stays false, and a later Dispose
            // call runs the cleanup again.
            mblnDisposedValue = true;              
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.Critical);
                    }
                }
            }            
        }
        //---------------------------------------------------------------
        //---------------------------------------------------------------     

        //---------------------------------------------------------------
        //---------------------------------------------------------------
        public void Dispose()
        {
            try
            {
                // Passing true only changes the trace text that Dispose writes. SuppressFinalize
                // then keeps the finalizer from calling Dispose(false) later, although the
                // disposed flag would skip that run anyway.
                Dispose(true);
                GC.SuppressFinalize(this);
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.Critical);
                    }
                }
            }
        }
        //---------------------------------------------------------------
        //---------------------------------------------------------------    

        //---------------------------------------------------------------
        //---------------------------------------------------------------
        ~CShellWindowsEventHandlerThread()
        {
            try
            {
                // Runs on the finalizer thread. Dispose(false) still calls StopThread there, which
                // can poll for up to 3300 ms and then abort the worker.
                Dispose(false);
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.Critical);
                    }
                }
            }
        }
        //---------------------------------------------------------------
        //---------------------------------------------------------------   

        //---------------------------------------------------------------
        //---------------------------------------------------------------
        [STAThread]
        public bool StartSTAThread()
        {
            genmTraceLineColor venmTraceLineColor = genmTraceLineColor.NoColor;
            CHighPerformanceTimer mobjTimeout = null;
            CHighPerformanceTimer mobjPause = null;
            // Returns true only when the worker has parked itself, that is, when a
            // WindowRegistered handler set the keep-alive flag to true. A revocation, a handler
            // that leaves the flag false, an error, or a timeout all return false.
            bool venmReturn = false;

            try
            {
                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> Thread = " + Thread.CurrentThread.GetApartmentState().ToString());
                    }
                }

                //------------------------------------------------------------
                // This MUST be the VERY 1st step done upon calling this function.
                // Do NOT Test BEFORE this, since we are depending on this Flag
                // being INSIDE THIS FUNCTION to mark its beginning and end:
                //------------------------------------------------------------
                mblnProcessing = true;
                //------------------------------------------------------------
                // IMPORTANT: This "STA Thread" Instantiation should occur
                //            OUTSIDE the "BACKGROUND THREAD" Instantiation:
                //------------------------------------------------------------
                mobjThread = new Thread(() => ThreadWorker(mintCookie));
                
                //------------------------------------   
                // Type Description :: Background OR Foreground: The Foreground Thread
                //                     remains active (ie running) even after the
                //                     main calling thread has terminated. 
                // Recommendation :: Avoid useing Foreground Thread (unless actually needed) 
                //                   because it may never terminate!  Then the App
                //                   would only be terminated by shutting down Windows!
                // Reason: You Cannot Set SetApartmentState()
                //         on the MAIN THREAD and (cannot START at all) if 
                //         its VALUE = "" (EMPTY) in MULTI-THREADED Applications.
                //------------------------------------                 

                //--------------------------------------
                // Type Description ::
                // Since we want to Make sure that this
                // thread will be destroyed once its job is done
                // We set its "IsBackground" to TRUE.
                //-------------------------------------- 
                mobjThread.IsBackground = true;
                //----------------------------------------------------
                // "STA Thread" Set:
                //----------------------------------------------------
                mobjThread.SetApartmentState(ApartmentState.STA);
                // The background flag and the apartment state have to be set before Start, because
                // SetApartmentState throws once a thread has started. After Start the worker runs
                // independently and begins raising its event.
                mobjThread.Start();

                // The trace text treats this value as milliseconds, so the caller waits for up to
                // one minute for the handler to return.
                double dblTimeout = 60000 ;
                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> Start WAITING for ThreadWorker to Complete handling the Event OR Timeout(" + dblTimeout + "ms) is reached");                        
                    }
                }
                //-------------------------------
                // WAIT for ThreadWorker to Complete handling the Event OR Timeout(1 min) is reached:
                //-------------------------------
                string strTimeoutError = "";
                // There are two timers: mobjTimeout measures the total wait, and mobjPause only
                // spaces out the polling loop.
                mobjTimeout = new CHighPerformanceTimer();
                mobjPause = new CHighPerformanceTimer();
                mobjTimeout.StartTimer();

                // The loop ends when the worker clears mblnProcessing or when the timeout passes.
                // Application.DoEvents keeps this thread's message queue moving while it waits, so
                // window messages and COM calls that reach this thread are still handled during
                // the wait.
                while (mblnProcessing)
                {
                    if (mobjTimeout.CalculateElapsedTime(false, ref strTimeoutError) > dblTimeout)
                    {
                        break;
                    }

                    Application.DoEvents();
                    // Pause(5) spaces out the polls so the loop does not spin continuously between
                    // DoEvents calls.
                    mobjPause.Pause(5);
                }

                // Example: a registration handler sets the keep-alive flag to true. The worker
                // then sets mblnWorkerEnteredWaitState before it clears mblnProcessing, so when
                // this loop exits the flag is already true and the method returns true. For a
                // revocation, the worker returns without touching the flag, and the method returns
                // false.
                venmReturn = mblnWorkerEnteredWaitState;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.Critical);
                    }
                }
            }
            finally
            {
                // Still true here only if the loop ended by timeout or by an exception. Resetting
                // it lets WaitToFinishWork and StopThread stop waiting on this call's flag, even
                // though the worker may still be inside its handler.
                if (mblnProcessing == true)
                {
                    mblnProcessing = false;
                    if (mobjDiagnostics != null)
                    {
                        if (mobjDiagnostics.IsTraceOn)
                        {
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> Timeout for ThreadWorker to finish EXPIRED -> Reset -> mblnProcessing = false");
                        }
                    }
                }

                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> Return = " + venmReturn);
                    }
                }

                // Both timers are local to this call and are released here, whichever path the
                // method left by.
                mobjTimeout = null;
                mobjPause = null;
            }

            return venmReturn;
        }
        //---------------------------------------------------------------
        //---------------------------------------------------------------        

        //---------------------------------------------------------------
        //---------------------------------------------------------------
        public void StopThread()
        {
            //--------------------------------------   
            // Type Description :: Background OR Foreground: The Foreground Thread
            //                     remains active (ie running) even after the
            //                     main calling thread has terminated. 
            // Recommendation :: Avoid useing Foreground Thread (unless actually needed) 
            //                   because it may never terminate!  Then the App
            //                   would only be terminated by shutting down Windows!
            // Reason: You Cannot Set SetApartmentState()
            //         on the MAIN THREAD and (cannot START at all) if 
            //         its VALUE = "" (EMPTY) in MULTI-THREADED Applications.
            //------------------------------------                
            genmTraceLineColor venmTraceLineColor = genmTraceLineColor.NoColor;
            CHighPerformanceTimer mobjTimeout = null;
            double dblTimeout = 0;
            string strTimeoutError = "";

            try
            {
                // There is nothing to stop when no thread was created, it was never started, or it
                // has already ended. ThreadState is tested as flags, since it also carries Background.
                if ((mobjThread == null) || (mobjThread != null && ((mobjThread.ThreadState & (ThreadState.Unstarted | ThreadState.Aborted | ThreadState.Stopped)) != 0)))
                {
                    if (mobjDiagnostics != null)
                    {
                        if (mobjDiagnostics.IsTraceOn)
                        {
                            if (mobjThread != null)
                            {
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> mobjThread.ThreadState = " + mobjThread.ThreadState.ToString() + " -> Thread is ALREADY STOPPED! -> Exit Function");
                            }
                            else
                            {
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> NO Thread to STOP! -> mobjThread Is NOTHING -> Exit Function");
                            }
                        }
                    }
                    return;
                }

                //-------------------------------
                // WAIT for ThreadWorker to Complete handling the last Event:
                //-------------------------------
                WaitToFinishWork();
                //-------------------------------
                // 
                // You WILL Need to PULSE-UNpause it before calling Thread.Abort()
                // To Avoid this Error when USER tries to exit the App 
                // while using more than (3) IE Browser Windows (ie [OPEN URL], [URL Tree], [Web Forms])
                // Error: [System.Threading.ThreadAbortException: Thread was being aborted.]
                //   After : StopThread():mobjThread.ThreadState -> Thread is STILL RUNNING -> FORCE the Thread to STOP -> Call mobjThread.Abort()
                // ThreadAbort Exception error (because the ThreadWorker was BLOCKED):
                // RED-COLOURED Call Stack: In the PARENT Thread, System.Windows.Forms.Application.Run creates a message pump and blocks
                // within a waiting state.
                // [System.Windows.Forms.Application.Run Method Description: Begins running a standard application message-processing
                // loop on the current thread, without a form.]
                //-------------------------------
                if (mblnWorkerEnteredWaitState == true)
                {
                    if (mobjDiagnostics != null)
                    {
                        //----------------------------
                        // The IF - THEN ELSE STATEMENT MUST Come First.
                        // Otherwise, we Pause ALL App Threads and the System Will Freeze
                        //----------------------------
                        if (mobjDiagnostics.IsTraceOn)
                        {
                            mobjDiagnostics.AddTraceDivider(">-", 0, 50, genmTraceLineColor.NoColor);
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> mblnWorkerEnteredWaitState = True -> PULSE the Lock Object to RELEASE the Lock and TERMINATE the STA ThreadWorker funct!", 0, 0, false, venmTraceLineColor);
                            mobjDiagnostics.AddTraceDivider(">-", 0, 50, genmTraceLineColor.NoColor);
                        }
                    }

                    // Monitor.Pulse may only be called by the thread that holds the lock, so the
                    // lock is entered, pulsed and released inside a try/finally. The pulse wakes
                    // the worker from Monitor.Wait, and once Exit releases the lock here, the
                    // worker takes the lock back and runs to its end.
                    try
                    {
                        // Exit sits in the finally block so the lock is released even when Pulse
                        // throws. Otherwise the worker could not take the lock back after it
                        // wakes.
                        Monitor.Enter(mobjLockObject);
                        try
                        {
                            Monitor.Pulse(mobjLockObject);
                        }
                        finally
                        {
                            Monitor.Exit(mobjLockObject);
                        }
                    }
                    catch (Exception ex)
                    {
                        if (mobjDiagnostics != null)
                        {
                            if (mobjDiagnostics.IsTraceOn)
                            {
                                //----------------------------
                                // The IF - THEN ELSE STATEMENT MUST Come First.
                                // Otherwise, we Pause ALL App Threads and the System Will Freeze
                                //----------------------------
                                mobjDiagnostics.AddTraceDivider(">-", 0, 50, genmTraceLineColor.Critical);
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> Error: [" + ex.ToString() + "] -> After trying to PULSE the Lock Object to UNPause it!", 0, 0, true, genmTraceLineColor.Critical);
                                mobjDiagnostics.AddTraceDivider(">-", 0, 50, genmTraceLineColor.Critical);
                            }
                        }
                    }
                }
                else
                {
                    // The worker is not parked, because it has already returned or is still inside
                    // its handler. Nothing is pulsed, and the state polling below decides whether
                    // the thread has to be aborted.
                    if (mobjDiagnostics != null)
                    {
                        //----------------------------
                        // The IF - THEN ELSE STATEMENT MUST Come First.
                        // Otherwise, we Pause ALL App Threads and the System Will Freeze
                        //----------------------------
                        if (mobjDiagnostics.IsTraceOn)
                        {
                            mobjDiagnostics.AddTraceDivider(">-", 0, 50, genmTraceLineColor.NoColor);
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> mblnWorkerEnteredWaitState = False -> Thread is NOT Locked", 0, 0, false, venmTraceLineColor);
                            mobjDiagnostics.AddTraceDivider(">-", 0, 50, genmTraceLineColor.NoColor);
                        }
                    }
                }

                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.NoColor);
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> Start WAITING for mobjThread to STOP!", 0, 0, false, genmTraceLineColor.NoColor);
                        mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.NoColor);
                    }
                }

                // This limit is compared against the same elapsed-time value as the 60000 ms wait,
                // so a released worker has about 300 ms to run its finally blocks and end.
                dblTimeout = 300;
                mobjTimeout = new CHighPerformanceTimer();
                CHighPerformanceTimer mobjPause = new CHighPerformanceTimer();
                mobjTimeout.StartTimer();

                // ThreadState is tested as a set of flags because a background thread also carries
                // the Background bit. A finished worker reports Background | Stopped, so a plain
                // equality test against Stopped would never match it.
                while ((mobjThread.ThreadState & (ThreadState.Stopped | ThreadState.Aborted)) == 0)
                {                    
                    if (mobjTimeout.CalculateElapsedTime(false, ref strTimeoutError) > dblTimeout)
                    {
                        break;
                    }

                    // This loop has no pause between polls, so it spins with DoEvents for at most
                    // the 300 ms limit.
                    Application.DoEvents();
                }

                // The thread is still running after 300 ms. This happens with a worker that never
                // parked and is still in its handler, or with one that the pulse did not release.
                if ((mobjThread.ThreadState & (ThreadState.Stopped | ThreadState.Aborted)) == 0)
                {
                    if (mobjDiagnostics != null)
                    {
                        if (mobjDiagnostics.IsTraceOn)
                        {
                            mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.NoColor);
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> Timer EXPIRED (after Waiting for " + dblTimeout + " ms) -> Thread is STILL RUNNING -> FORCE the Thread to STOP -> Call mobjThread.Abort()", 0, 0, false, venmTraceLineColor);
                            mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.NoColor);
                        }
                    }

                    //---------------------------------
                    // Force the mobjThread to STOP:
                    //---------------------------------
                    mobjThread.Abort();

                    // Abort raises ThreadAbortException inside the worker. Its catch block traces
                    // the exception, its finally block clears mblnProcessing, and then the thread
                    // ends. StartTimer is called again on the same timer before up to 50 more ms
                    // of polling.
                    dblTimeout = 50;
                    mobjTimeout.StartTimer();

                    while ((mobjThread.ThreadState & (ThreadState.Stopped | ThreadState.Aborted)) == 0)
                    {
                        if (mobjTimeout.CalculateElapsedTime(false, ref strTimeoutError) > dblTimeout)
                        {
                            break;
                        }

                        Application.DoEvents();
                    }

                    // Both branches below only write to the trace. The method returns whether the
                    // thread has ended or not.
                    if ((mobjThread.ThreadState & (ThreadState.Stopped | ThreadState.Aborted)) != 0)
                    {
                        if (mobjDiagnostics != null)
                        {
                            if (mobjDiagnostics.IsTraceOn)
                            {
                                mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.NoColor);
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> THREAD STOPPED", 0, 0, false, venmTraceLineColor);
                            }
                        }
                    }
                    else
                    {
                        if (mobjDiagnostics != null)
                        {
                            if (mobjDiagnostics.IsTraceOn)
                            {
                                mobjDiagnostics.AddTraceDivider("*", 0, 100, genmTraceLineColor.NoColor);
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> TIMEOUT has been reached (" + dblTimeout + "ms) but it is EXPECTED to be ABORTED", 0, 0, false, venmTraceLineColor);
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
                            //----------------------------
                            // The IF - THEN ELSE STATEMENT MUST Come First.
                            // Otherwise, we Pause ALL App Threads and the System Will Freeze
                            //----------------------------
                            mobjDiagnostics.AddTraceDivider("<>", 0, 100, genmTraceLineColor.NoColor);
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> Thread has been SUCCESSFULLY STOPPED!", 0, 0, false, venmTraceLineColor);
                            mobjDiagnostics.AddTraceDivider("<>", 0, 100, genmTraceLineColor.NoColor);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.Critical);
                    }
                }
            }
            finally
            {
                // Only the reference to the timeout timer is dropped here; mobjThread is left for
                // Dispose to clear.
                mobjTimeout = null;
            }
        }
        //---------------------------------------------------------------
        //---------------------------------------------------------------     

        //---------------------------------------------------------------
        //---------------------------------------------------------------
        public void WaitToFinishWork()
        {
            genmTraceLineColor venmTraceLineColor = genmTraceLineColor.NoColor;
            CHighPerformanceTimer mobjTimeout = null;
            CHighPerformanceTimer mobjPause = null;
            double dblTimeout = 0;
            string strTimeoutError = "";

            try
            {
                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ")");
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> WAIT for Thread to Complete handling All Events!");
                    }
                }

                //-------------------------------
                // WAIT for ThreadWorker to Complete handling All Events:
                //-------------------------------
                dblTimeout = 3000;
                // Polls for up to 3000 ms, with a short pause between checks, for the worker to
                // clear mblnProcessing. StopThread calls this method before it looks at the
                // wait-state flag, so that a worker that is about to park has the chance to do so.
                mobjTimeout = new CHighPerformanceTimer();
                mobjPause = new CHighPerformanceTimer();
                mobjTimeout.StartTimer();

                // A worker that has already cleared the flag, or that never ran, lets this loop
                // exit at once. An empty wait costs only the trace lines.
                while (mblnProcessing)
                {
                    if (mobjTimeout.CalculateElapsedTime(false, ref strTimeoutError) > dblTimeout)
                    {
                        break;
                    }

                    Application.DoEvents();
                    mobjPause.Pause(5);
                }
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> Error: [" + ex.ToString() + "]", 1, 0, true, genmTraceLineColor.Critical);
                    }
                }
            }
            finally
            {
                // Reached with the flag still true only after a timeout or an error. Clearing it
                // lets later waits return at once, and it also means StopThread then finds the
                // wait-state flag false and has to rely on its own timeout and Abort.
                if (mblnProcessing == true)
                {
                    mblnProcessing = false;
                    if (mobjDiagnostics != null)
                    {
                        if (mobjDiagnostics.IsTraceOn)
                        {
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> Timeout for ThreadWorker to finish EXPIRED -> Reset -> mblnProcessing = false");
                        }
                    }
                }

                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ")");
                    }
                }

                mobjTimeout = null;
                mobjPause = null;
            }
        }
        //---------------------------------------------------------------
        //---------------------------------------------------------------             

        //---------------------------------------------------------------
        //---------------------------------------------------------------
        private void ThreadWorker(int intCookie)
        {
            //---------------------------------------------------------                   
            // The Thread runs in a LOOP until terminated,
            // while it performs useful routines as part of a BACKGROUND Thread
            // CANNOT USE Sub Main() because that runs in a FOREGROUND (ie active) Thread!
            //---------------------------------------------------------
            // Type Description :: Background OR Foreground: The Foreground Thread
            //                     remains active (ie running) even after the
            //                     main calling thread has terminated. 
            // Recommendation :: Avoid useing Foreground Thread (unless actually needed) 
            //                   because it may never terminate!  Then the App
            //                   would only be terminated by shutting down Windows!
            // Reason: You Cannot Set SetApartmentState()
            //         on the MAIN THREAD and (cannot START at all) if 
            //         its VALUE = "" (EMPTY) in MULTI-THREADED Applications.
            //---------------------------------------------------------
            genmTraceLineColor venmTraceLineColor = genmTraceLineColor.NoColor;
            // Starts out false, so the thread ends after the event unless a WindowRegistered
            // handler sets it to true.
            bool blnKeepThreadAlive = false;

            try
            {
                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceEnter(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + intCookie + ") -> Thread = " + Thread.CurrentThread.GetApartmentState().ToString());
                    }
                }

                // The event type is read from the shared field when the worker reaches this point,
                // not when the thread is started.
                switch (mvenmShellWindowsEventType)
                {
                    case genmShellWindowsEventType.WindowRegistered:
                        // Takes the item with the highest index, Count - 1; with 4 shell windows
                        // that is index 3. If the item cannot be cast to WebBrowser, or the index
                        // is out of range, the exception ends the worker through the catch below.
                        SHDocVw.WebBrowser objBrowser = (SHDocVw.WebBrowser)mobjShellWindows.Item(mobjShellWindows.Count - 1);
                        // The browser is passed by ref, so the handler may replace this worker's
                        // reference before it is stored in the shared static field. If no handler
                        // is attached, the event field is null,
                        // the call throws, and the worker ends through the catch.
                        WindowRegistered(intCookie, ref objBrowser, ref blnKeepThreadAlive);
                        mobjBrowser = objBrowser;
                        break;
                    case genmShellWindowsEventType.WindowRevoked:
                        // The revocation handler receives only the cookie. As with registration,
                        // an exception thrown here is caught and traced by this worker.
                        WindowRevoked(intCookie);
                        // Forcing the flag to false makes the worker end after a revocation, so
                        // this path never parks the thread.
                        blnKeepThreadAlive = false;
                        break;
                }
                //-----------------------
                // This should Only occur at the end of the WindowRevoked() Event!
                //-----------------------
                if (blnKeepThreadAlive == false)
                {
                    if (mobjDiagnostics != null)
                    {
                        if (mobjDiagnostics.IsTraceOn)
                        {
                            mobjDiagnostics.AddTraceDivider("->", 1, 50, genmTraceLineColor.NoColor);
                            mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + mintCookie + ") -> blnKeepThreadAlive = false -> Terminate ThreadWorker", 1, 0, false, venmTraceLineColor);
                            mobjDiagnostics.AddTraceDivider("->", 1, 50, genmTraceLineColor.NoColor);
                        }
                    }
                    //---------------------
                    // IMPORTANT: This resets the Flag by EXITING the Thread Safely 
                    //            before Locking the thread/Waiting to be Un-locked
                    //---------------------
                    mblnProcessing = false;
                    // The outer finally block still runs after this return. It writes the exit
                    // trace and clears mblnProcessing a second time.
                    return;
                }

                // The order here matters. The wait-state flag is set before mblnProcessing is
                // cleared, so StartSTAThread, which reads it right after it sees mblnProcessing
                // turn false, finds it already true and returns true.
                mblnWorkerEnteredWaitState = true;
                // Clearing this flag now releases StartSTAThread's polling loop while this thread
                // goes on to block. The caller does not have to wait through the parked period.
                mblnProcessing = false;

                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceDivider("<-", 1, 50, genmTraceLineColor.NoColor);
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + intCookie + ") -> Enter Wait state", 1, 0, false, venmTraceLineColor);
                        mobjDiagnostics.AddTraceDivider("<-", 1, 50, genmTraceLineColor.NoColor);
                    }
                }

                //---------------------------------
                // Enter the Mutex Locked State
                //---------------------------------
                Monitor.Enter(mobjLockObject);
                // Monitor.Wait releases the lock and blocks with no timeout until another thread
                // pulses it, then takes the lock back and returns true. In this code the pulse
                // comes from StopThread.
                try
                {
                    if (Monitor.Wait(mobjLockObject) == true)
                    {
                        // Cleared as soon as the worker wakes, so a StopThread call made after
                        // this point does not pulse a worker that is no longer waiting.
                        mblnWorkerEnteredWaitState = false;
                        if (mobjDiagnostics != null)
                        {
                            //----------------------------
                            // The IF - THEN ELSE STATEMENT MUST Come First.
                            // Otherwise, we Pause ALL App Threads and the System Will Freeze
                            //----------------------------
                            if (mobjDiagnostics.IsTraceOn)
                            {
                                mobjDiagnostics.AddTraceDivider("+>", 1, 50, genmTraceLineColor.NoColor);
                                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + intCookie + ") -> WAITING Thread has been PULSED -> Terminate STA ThreadWorker", 1, 0, false, venmTraceLineColor);
                                mobjDiagnostics.AddTraceDivider("+>", 1, 50, genmTraceLineColor.NoColor);
                            }
                        }
                    }
                }
                finally
                {
                    // Cleared again in the finally block so that an abort or an exception during
                    // the wait does not leave the flag true. Monitor.Exit then gives the lock
                    // back.
                    mblnWorkerEnteredWaitState = false;
                    //---------------------------------
                    // Leave the Mutex Locked State
                    //---------------------------------
                    Monitor.Exit(mobjLockObject);
                }
            }
            catch (Exception ex)
            {
                // An abort from StopThread, an exception from a handler, or an invalid browser
                // item all land here and are only traced.
                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + intCookie + ") -> Error: [" + ex.ToString() + "]", 1, 0, true, genmTraceLineColor.Critical);
                    }
                }
            }
            finally
            {
                // Runs on every exit path, including the early return and a failing handler.
                // Pollers of mblnProcessing therefore stop waiting as soon as the worker has
                // ended, without running out their full timeout.
                if (mobjDiagnostics != null)
                {
                    if (mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceExit(System.Reflection.MethodBase.GetCurrentMethod(), mvenmShellWindowsEventType.ToString() + " -> Cookie(" + intCookie + ")", 1, 0);
                    }
                }

                //---------------------
                // IMPORTANT: This resets the Flag
                //            before EXITING the Thread
                //---------------------
                mblnProcessing = false;
            }            
        }        
        //---------------------------------------------------------------
        //---------------------------------------------------------------         
        
    }
}
