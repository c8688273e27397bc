/*
 * Runs a handler for an HTML event on a separate STA worker thread while the calling thread keeps
 * pumping Windows messages. Call is the default dispatch member. It sets the shared mblnProcessing
 * flag, starts ThreadWorker, and loops on Application.DoEvents until the flag clears or 3000 ms
 * pass. ThreadWorker uses the event type given at construction to decide whether to invoke Handler
 * and with what argument, and it clears the flag in its finally block. WaitToFinishWork lets other
 * code wait on the same flag, optionally lingering briefly to catch events that start new work.
 * Handler must be assigned before Call, and Dispose drops the held references.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using QuataTia;
using JalriRel;
using EvlaRo;
using GalvoTra;
using FTTimer;
using mshtml;

namespace QuataTia
{
    [ClassInterface(ClassInterfaceType.AutoDispatch)]
    [ComVisible(true)]
    public partial class DHTMLEventHandlerThread
    {
        #region Fields

        /// <summary>
        /// Document whose parentWindow.event the worker passes to Handler. ThreadWorker reads it on
        /// the worker thread when it runs, not when Call is entered, so it holds whatever event the
        /// window has at that moment.
        /// </summary>
        private IHTMLDocument2 mobjDoc;
        /// <summary>
        /// Must be set before Call. If it is null, the Invoke in ThreadWorker throws, the exception
        /// is only traced, and the event gets no handling.
        /// </summary>
        public DHTMLEvent Handler;
        /// <summary>
        /// The last worker Call started. It is never joined, and Call's finally block sets it back
        /// to null, so after Call returns it holds nothing even if the worker is still running.
        /// </summary>
        private Thread mobjThread = default;
        /// <summary>
        /// Read only in the htmlIHTMLEventObj branch of ThreadWorker, which requires Targeting true
        /// and FoundTargetElem false before it invokes Handler. If this is null, Handler is not
        /// invoked there.
        /// </summary>
        private CSessionSettings mobjSessionSettings; //Used for Targeting session
        /// <summary>
        /// Busy flag shared by the calling thread and every worker. Call sets it, each worker's
        /// finally clears it, and the timeouts in Call and WaitToFinishWork clear it too. There is
        /// one flag for all workers, so a nested Call started during a DoEvents pump, and that
        /// call's worker, change the same value an outer wait is watching.
        /// </summary>
        private bool mblnProcessing;
        /// <summary>
        /// Fixed at construction. It selects the ThreadWorker branch and the 20 ms or 5 ms recheck
        /// pause in WaitToFinishWork.
        /// </summary>
        private genmHTMLEventType mvenmHTMLEventType;



        #endregion Fields

        #region Constructors


        /// <summary>
        /// Every trace call checks this for null and IsTraceOn, so assigning null turns tracing off
        /// without changing how events are handled.
        /// </summary>
        public CDiag Diagnostics
        {
            get => mobjDiagnostics;
            set => mobjDiagnostics = value;
        }

        
        /// <summary>
        /// Only stores its arguments and validates none of them. A null objDoc shows up later as an
        /// exception inside ThreadWorker, where it is caught and traced.
        /// </summary>
        public DHTMLEventHandlerThread(IHTMLDocument2 objDoc, genmHTMLEventType venmHTMLEventType, CDiag objDiagnostics, CSessionSettings objSessionSettings)
        {
            try
            {
                mobjDoc = objDoc;
                mobjDiagnostics = objDiagnostics;

                mobjSessionSettings = objSessionSettings;

                mvenmHTMLEventType = venmHTMLEventType;
                mblnProcessing = false;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex + "]", 0, 0, true, genmTraceLineColor.clrTraceError);
            }
        }

        #endregion Constructors

        /// <summary>
        /// Set by the first Dispose so that later calls skip the clean-up block.
        /// </summary>
        private bool mblnDisposedValue;
        #region IDisposable Support
        /// <summary>
        /// The explicit path and the finalizer path do the same work here; blnDisposing changes
        /// only the trace text.
        /// </summary>
        protected virtual void Dispose(bool blnDisposing)
        {
            genmTraceLineColor venmTraceLineColor;

            venmTraceLineColor = genmTraceLineColor.clrNotValid;

            try
            { 
                if (!(mblnDisposedValue))
                {
                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    {
                        mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 1, venmTraceLineColor);

                        if (blnDisposing)
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), mvenmHTMLEventType.ToString() + " -> blnDisposing = True -> Explicitly called programmatically", 1, 0, false, venmTraceLineColor);
                        else
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), mvenmHTMLEventType.ToString() + " -> blnDisposing = False -> Called by Garbage Collection via Finalize() method", 1, 0, false, venmTraceLineColor);
                    }

                    //blnDisposing - dispose of managed state (managed objects).
                    mobjThread = null;
                    mobjDoc = null;
                    mobjSessionSettings = null;

                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                        mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 1, venmTraceLineColor);

                    // Cleared last so the exit trace just above can still be written.
                    mobjDiagnostics = null;
                }

                mblnDisposedValue = true;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex + "]", 1, 0, true, genmTraceLineColor.clrTraceError);
            }

        }

        // This code added by Visual Basic to correctly implement the disposable pattern.
        public void Dispose()
        {
            // Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            
            try
            {
                Dispose(true);
                // Stops the finalizer from running Dispose(false) again after an explicit Dispose.
                GC.SuppressFinalize(this);
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex + "]", 0, 0, true, genmTraceLineColor.clrTraceError);

            }

        }
        #endregion IDisposable Support


        #region Destructors

        /// <summary>
        /// Runs only when Dispose was never called, since Dispose suppresses finalization.
        /// </summary>
        ~DHTMLEventHandlerThread()
        {
            try
            { 
                //Return method
                Dispose(false);

            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex + "]", 0, 0, true, genmTraceLineColor.clrTraceError);
                
            }

        }

        #endregion Destructors


        #region Methods

        //ACTIVATES ON HTML EVENT!
        [DispId(0)]
        [STAThread]
        public void Call()
        {
            CHighPerformanceTimer objWhilePauseTimer = default;
            genmTraceLineColor venmTraceLineColor = default;

            try
            {
                venmTraceLineColor = genmTraceLineColor.clrNotValid;

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, venmTraceLineColor);
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), mvenmHTMLEventType.ToString() + " -> Thread = " + Thread.CurrentThread.GetApartmentState().ToString(), 0, 0, false, venmTraceLineColor);
                }

                // Set before Start. Otherwise a fast worker could clear the flag before this
                // assignment, and the loop below would then see true and wait the full 3000 ms
                // with no work running.
                mblnProcessing = true;
                mobjThread = new Thread(ThreadWorker);
                // SetApartmentState must come before Start; calling it on a started thread throws.
                mobjThread.SetApartmentState(ApartmentState.STA);
                mobjThread.Start();

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Start WAITING for ThreadWorker to Complete handling the Event!", 0, 0, false, venmTraceLineColor);


                //Wait for Thread to exit (mobjThread.Join()) in WHILE LOOP to allow for 
                //expiration and allow User interface to do things (Application.DoEvents())
                int intMaxWaitTime;
                string strTrash = "";

                intMaxWaitTime = 3000; // 3 second timeout to allow some work to be accomplished in the thread before forcibly exiting
                objWhilePauseTimer = new CHighPerformanceTimer();
                objWhilePauseTimer.StartTimer();
                // The loop watches the flag rather than the thread, so it ends when any worker
                // clears it, including the worker of a nested Call started during DoEvents.
                // Example: the worker finishes after 800 ms, the flag goes false, and Call returns
                // at about 800 ms. A worker still busy at 3000 ms makes the break fire instead.
                while (mblnProcessing)
                {
                    if (objWhilePauseTimer.CalculateElapsedTime(false, ref strTrash) > intMaxWaitTime)
                        break;

                    // Pumps the message queue so the UI keeps responding and further HTML events
                    // can be dispatched, which can re-enter Call on this same thread.
                    Application.DoEvents();
                }

                // Returning still runs the finally block below.
                return;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex + "]", 0, 0, true, genmTraceLineColor.clrTraceError);
            }
            finally
            {
                //Clean Up
                if (mblnProcessing)
                {
                    // Reached only when the flag is still set, meaning after the 3000 ms break or
                    // an exception. The worker may still be running and will clear the flag again
                    // when it ends.
                    mblnProcessing = false;
                    
                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Timeout for ThreadWorker to finish EXPIRED -> Reset -> mblnProcessing = false", 0, 0, false, venmTraceLineColor);
                }

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, venmTraceLineColor);

                // Drops the reference only; the thread keeps running until ThreadWorker finishes.
                mobjThread = null;
                objWhilePauseTimer = null;

                GC.Collect(); //Forces Garbage Collector to run so pEvent object gets cleared out here!
            }

        }

        /// <summary>
        /// Blocks the caller, while pumping messages, until the workers are idle. With
        /// blnWaitForAdditionallEventTriggersToComplete false it returns as soon as the flag is
        /// clear. With true it also pauses briefly and rechecks, so work started by a follow-up
        /// event is waited for as well. It returns even while work is still running once a single
        /// 1000 ms wait runs out.
        /// </summary>
        public void WaitToFinishWork(bool blnWaitForAdditionallEventTriggersToComplete = true)
        {
            
            genmTraceLineColor venmTraceLineColor = default;
            CHighPerformanceTimer objWhilePauseTimer = default;
            CHighPerformanceTimer objTimer = default;
            bool blnExit;
            
            try
            {
                venmTraceLineColor = genmTraceLineColor.clrNotValid;

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                {
                    mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 1, venmTraceLineColor);

                    if (blnWaitForAdditionallEventTriggersToComplete)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), mvenmHTMLEventType.ToString() + " -> blnWaitForAdditionallEventTriggersToComplete(" + blnWaitForAdditionallEventTriggersToComplete.ToString() + ") -> WAIT for Thread to Complete handling All Events!", 1, 0, false, venmTraceLineColor);
                    else
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), mvenmHTMLEventType.ToString() + " -> blnWaitForAdditionallEventTriggersToComplete(" + blnWaitForAdditionallEventTriggersToComplete.ToString() + ") -> ONLY WAIT for Current ThreadWorker to complete!", 1, 0, false, venmTraceLineColor);
                }
            
                //Wait for Thread to exit (mobjThread.Join()) in WHILE LOOP to allow for 
                //expiration and allow User interface to do things (Application.DoEvents())
                int intMaxWaitTime;
                string strTrash = "";

                // This budget covers one round, not the whole call, because the timer restarts at
                // the top of each round.
                intMaxWaitTime = 1000; // 1 seconds - Delay FORs the full time.. allow for multiple events to happen naturaly like the HTML Events override does 
                objWhilePauseTimer = new CHighPerformanceTimer();
                objTimer = new CHighPerformanceTimer();
                blnExit = false;

                while (! blnExit)
                {
                    objWhilePauseTimer.StartTimer();
                    // If the flag is already clear, this loop does not run and the round goes
                    // straight to the checks below.
                    while (mblnProcessing)
                    {
                        if (objWhilePauseTimer.CalculateElapsedTime(false, ref strTrash) > intMaxWaitTime)
                        break;
                        Application.DoEvents();
                    }

                    // A flag still set here means the 1000 ms ran out. The method gives up, and
                    // the finally block clears the flag.
                    if (mblnProcessing)
                    { 
                        //Continue to wait for all events to complete.. so break out and Return
                        blnExit = true;
                    }
                    else if (! blnWaitForAdditionallEventTriggersToComplete)
                    { 
                        //Exit if Current Thread is complete by itself..do not wait for other events to trigger!
                        blnExit = true;
                    }
                    else
                    {
                        // The htmlIHTMLEventObj type gets a 20 ms grace pause; other types get 5
                        // ms before the flag is read again.
                        if (mvenmHTMLEventType == genmHTMLEventType.htmlIHTMLEventObj)
                        {
                            //This allows time for an additional HTML Event to get triggered within the Current Thread..
                            //helps for times when System.DoEvents misses restarting the Web Browser load thread2
                            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mblnProcessing = false -> Pause 20ms before rechecking value", 1, 0, false, venmTraceLineColor);

                            //Pause a little while incase another event triggers and restarts the thread and sets mblnProcessing = True again!
                            objTimer.Pause(20, 0);
                        }
                        else
                        { 
                            //This allows time for an additional HTML Event to get triggered within the Current Thread..
                            //helps for times when System.DoEvents misses restarting the Web Browser load thread2
                            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mblnProcessing = false -> Pause 5ms before rechecking value", 1, 0, false, venmTraceLineColor);

                            //Pause a little while incase another event triggers and restarts the thread and sets mblnProcessing = True again!
                            objTimer.Pause(5, 0);
                        }

                        // If the flag is still clear after the pause, the wait ends. If it is set
                        // again, new work has started and another round begins with a fresh 1000
                        // ms budget. Example: the worker clears the flag at 300 ms, the flag is
                        // set again during the pause, and the second round waits up to 1000 ms
                        // more.
                        if (!mblnProcessing)
                        { 
                            blnExit = true;
                        }
                    }
                }
                
                

                return;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex + "]", 1, 0, true, genmTraceLineColor.clrTraceError);
            }
            finally
            {
                //Clean Up
                if (mblnProcessing)
                {
                    // Forcing the flag clear lets the next Call or wait start from idle, even
                    // though a worker may still be running.
                    mblnProcessing = false;
                    
                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Timeout for ThreadWorker to finish EXPIRED -> Reset -> mblnProcessing = false", 1, 0, false, venmTraceLineColor);
                }
                
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 1, venmTraceLineColor);
                
                objWhilePauseTimer = null;
                objTimer = null;
            }

        }

        #endregion Methods

        #region Private Methods

        /// <summary>
        /// Body of the worker thread started by Call. It takes no argument and reads the event
        /// type, session settings and document from fields.
        /// </summary>
        private void ThreadWorker()
        {
            genmTraceLineColor venmTraceLineColor = default;

            try
            {
                venmTraceLineColor = genmTraceLineColor.clrNotValid;

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 1, venmTraceLineColor);

                // Each branch decides whether Handler runs and with which event object. All of
                // them end in the finally block that clears the busy flag.
                switch (mvenmHTMLEventType)
                {
                    // These two event types call Handler with null, so their handlers receive no
                    // event object.
                    case genmHTMLEventType.htmlOnreadystatechange:
                    case genmHTMLEventType.htmlOnclick:
                        Handler.Invoke(null);
                        break;

                    case genmHTMLEventType.htmlIHTMLEventObj:
                        // For this type, Handler runs only while a session is targeting and has
                        // not yet found its element. In every other case the branch only writes a
                        // trace.
                        if (mobjSessionSettings != null && mobjSessionSettings.Targeting && ! mobjSessionSettings.FoundTargetElem)
                        {
                            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                                mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mvenmHTMLEventType = " + mvenmHTMLEventType.ToString() + " -> mobjSessionSettings.Targeting = True -> mobjSessionSettings.FoundTargetElem = False -> RaiseEvent -> Handler(mobjDoc.parentWindow.@event)", 1, 0, false, genmTraceLineColor.clrNotValid);

                            // The event is read here on the worker, at the moment the worker runs.
                            Handler.Invoke(mobjDoc.parentWindow.@event);
                        }
                        else
                        { 
                            // This branch does nothing but trace, and only when tracing is on.
                            if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                            {
                                // Each link of the chain is checked before screenX and screenY are
                                // read. A missing document, window or event therefore only selects
                                // the shorter trace text.
                                if (mobjDoc != null && mobjDoc.parentWindow != null && mobjDoc.parentWindow.@event != null)
                                { 
                                    if (mobjSessionSettings != null)
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mvenmHTMLEventType = " + mvenmHTMLEventType.ToString() + " -> mobjSessionSettings.Targeting = " + mobjSessionSettings.Targeting.ToString() + " -> mobjSessionSettings.FoundTargetElem = " + mobjSessionSettings.FoundTargetElem.ToString() + " ->  Do NOT RaiseEvent -> Handler() -> pEvent(screenX=" + mobjDoc.parentWindow.@event.screenX + ",screenY=" + mobjDoc.parentWindow.@event.screenY + ")", 1, 0, false, genmTraceLineColor.clrNotValid);
                                    else 
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mvenmHTMLEventType = " + mvenmHTMLEventType.ToString() + " -> mobjSessionSettings == null ->  Do NOT RaiseEvent -> Handler() -> pEvent(screenX=" + mobjDoc.parentWindow.@event.screenX + ",screenY=" + mobjDoc.parentWindow.@event.screenY + ")", 1, 0, false, genmTraceLineColor.clrNotValid);
                                }
                                else
                                { 
                                    if (mobjSessionSettings != null)
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mvenmHTMLEventType = " + mvenmHTMLEventType.ToString() + " -> mobjDoc.parentWindow.@event == null -> mobjSessionSettings.Targeting = " + mobjSessionSettings.Targeting.ToString() + " -> mobjSessionSettings.FoundTargetElem = " + mobjSessionSettings.FoundTargetElem.ToString() + " ->  Do NOT RaiseEvent -> Handler()", 1, 0, false, genmTraceLineColor.clrNotValid);
                                    else
                                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mvenmHTMLEventType = " + mvenmHTMLEventType.ToString() + " -> mobjSessionSettings == null -> mobjDoc.parentWindow.@event == null -> Do NOT RaiseEvent -> Handler()", 1, 0, false, genmTraceLineColor.clrNotValid);

                                }
                            }
                        }

                        break;

                    // Any other event type invokes Handler with the window's current event, which
                    // may be null. A null mobjDoc throws here and is caught below.
                    default:
                        if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mvenmHTMLEventType = " + mvenmHTMLEventType.ToString() + " -> RaiseEvent -> Handler(mobjDoc.parentWindow.@event)", 1, 0, false, genmTraceLineColor.clrNotValid);

                        Handler.Invoke(mobjDoc.parentWindow.@event);
                        break;
                }
                return;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex + "]", 1, 0, true, genmTraceLineColor.clrTraceError);
            }
            finally
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 1, venmTraceLineColor);

                // Runs on success and failure alike, and this is what ends the waits in Call and
                // WaitToFinishWork.
                mblnProcessing = false;

                // A full collection runs after every event, on the worker thread.
                GC.Collect();
            }

        }

        #endregion Private Methods

    }
}
