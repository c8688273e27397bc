using System;
using System.Reflection;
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
    public partial class DHTMLEventHandlerFunctThread
    {
        #region Fields

        /// <summary>
        /// The document whose parentWindow.event is passed to Handler. It is read as the event
        /// arrives (Call), since the events the wait lets through change it before the worker runs.
        /// </summary>
        private IHTMLDocument2 mobjDoc;
        private IHTMLEventObj mobjEvent;
        /// <summary>
        /// Must be assigned before the first Call. ThreadWorker invokes it without a null check,
        /// and any exception there is only traced.
        /// </summary>
        public DHTMLEventFunct Handler;
        private Thread mobjThread = default;
        private CSessionSettings mobjSessionSettings; //Used for Targeting session
        /// <summary>
        /// True from just before the worker starts until the worker's finally block or a wait
        /// timeout clears it. WaitToFinishWork polls it; Call waits for its own worker thread.
        /// </summary>
        private bool mblnProcessing;
        private genmHTMLEventType mvenmHTMLEventType;

        #endregion Fields

        #region Constructors


        public CDiag Diagnostics
        {
            get => mobjDiagnostics;
            set => mobjDiagnostics = value;
        }

        
        /// <summary>
        /// Only stores the references. No thread is created until Call runs.
        /// </summary>
        public DHTMLEventHandlerFunctThread(IHTMLDocument2 objDoc, genmHTMLEventType venmHTMLEventType, CDiag objDiagnostics, CSessionSettings objSessionSettings)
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

        private bool mblnDisposedValue;
        #region IDisposable Support
        /// <summary>
        /// Guarded by mblnDisposedValue, so a second call, or the finalizer after an explicit
        /// Dispose, does nothing. Diagnostics is cleared last so the exit trace can still be
        /// written.
        /// </summary>
        protected virtual void Dispose(bool blnDisposing)
        {
            genmTraceLineColor venmTraceLineColor;

            venmTraceLineColor = genmTraceLineColor.clrNotValid;

            try
            { 
                // Skipped once disposed, but the flag is still set below even if this block is
                // skipped.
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

                    // Cleared after AddTraceExit. Clearing it earlier would drop the exit line.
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
                // SuppressFinalize runs only if Dispose(true) does not throw. Dispose(true)
                // catches its own exceptions, so in practice it always runs.
                Dispose(true);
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
        /// Runs only when Dispose was never called, because Dispose suppresses finalization.
        /// </summary>
        ~DHTMLEventHandlerFunctThread()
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
        public bool Call()
        {
            // Bounds how long the calling thread waits for the worker.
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

                mobjEvent = mobjDoc.parentWindow.@event;
                // Set before Start so WaitToFinishWork cannot see false before the worker has begun.
                mblnProcessing = true;
                // The handler runs on its own STA thread, so a slow handler does not block the
                // browser thread's message handling beyond the wait below.
                mobjThread = new Thread(ThreadWorker);
                mobjThread.SetApartmentState(ApartmentState.STA);
                // The thread is never joined. After a timeout it may still be running when this
                // method returns.
                // The worker gets this event itself: an event dispatched during the wait below
                // runs a nested Call that overwrites mobjEvent, mobjThread and mblnProcessing.
                mobjThread.Start(mobjEvent);
                Thread objThread = mobjThread;

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Start WAITING for ThreadWorker to Complete handling the Event!", 0, 0, false, venmTraceLineColor);


                //Wait for Thread to exit (mobjThread.Join()) in WHILE LOOP to allow for 
                //expiration and allow User interface to do things (Application.DoEvents())
                int intMaxWaitTime;
                string strTrash = "";

                intMaxWaitTime = 3000; // 3 second timeout to allow some work to be accomplished in the thread before forcibly exiting
                objWhilePauseTimer = new CHighPerformanceTimer();
                objWhilePauseTimer.StartTimer();
                // DoEvents keeps pumping UI messages, so the form stays responsive and further
                // HTML events can be dispatched while waiting.
                while (objThread.IsAlive)
                {
                    // Exits after more than 3000 ms even if the handler is still running.
                    if (objWhilePauseTimer.CalculateElapsedTime(false, ref strTrash) > intMaxWaitTime)
                        break;

                    Application.DoEvents();
                }

                // The same value is returned on success, timeout and error, so the caller cannot
                // tell them apart.
                return true;
            }
            catch (Exception ex)
            {
                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex + "]", 0, 0, true, genmTraceLineColor.clrTraceError);
                
                // True is returned even after an exception.
                return true;
            }
            finally
            {
                //Clean Up
                if (mblnProcessing)
                {
                    // Clearing the flag after a timeout means a later WaitToFinishWork does not
                    // wait for a worker that overran.
                    mblnProcessing = false;

                    if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                        mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Timeout for ThreadWorker to finish EXPIRED -> Reset -> mblnProcessing = false", 0, 0, false, venmTraceLineColor);
                }

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, venmTraceLineColor);

                // Dropping the reference does not stop a worker that is still running.
                mobjThread = null;
                objWhilePauseTimer = null;
            }
        }

        /// <summary>
        /// Waits for the current worker, and optionally for workers started by follow-on events.
        /// Each wait is capped at 1000 ms per round.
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

                // The timer restarts every round. For example, three back-to-back events could
                // each hold the wait for up to 1000 ms, plus a 5 ms pause between rounds.
                intMaxWaitTime = 1000; // 1 seconds - Delay FORs the full time.. allow for multiple events to happen naturaly like the HTML Events override does 
                objWhilePauseTimer = new CHighPerformanceTimer();
                objTimer = new CHighPerformanceTimer();
                blnExit = false;

                while (! blnExit)
                {
                    // Restarted per round, so a new event that set mblnProcessing again gets a
                    // fresh 1000 ms.
                    objWhilePauseTimer.StartTimer();
                    while (mblnProcessing)
                    {
                        if (objWhilePauseTimer.CalculateElapsedTime(false, ref strTrash) > intMaxWaitTime)
                        break;
                        Application.DoEvents();
                    }

                    // Still busy after the cap, so the wait gives up. The finally block then
                    // clears the flag.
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
                        //This allows time for an additional HTML Event to get triggered within the Current Thread..
                        //helps for times when System.DoEvents misses restarting the Web Browser load thread2
                        if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                            mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mblnProcessing = false -> Pause 5ms before rechecking value", 1, 0, false, venmTraceLineColor);

                        //Pause a little while incase another event triggers and restarts the thread and sets mblnProcessing = True again!
                        objTimer.Pause(5, 0);
                        
                        // Still false after the pause means no new event arrived, so the wait
                        // ends. True starts another round.
                        if (!mblnProcessing)
                        { 
                            blnExit = true;
                        }
                    }
                }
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
                    // The overrunning worker is abandoned from this object's point of view. Its
                    // own finally block will set the flag false again later.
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
        /// Runs on the STA thread created in Call. The finally block always clears mblnProcessing,
        /// including when the handler throws or Handler is null.
        /// </summary>
        private void ThreadWorker(object objEvent)
        {
            genmTraceLineColor venmTraceLineColor = default;

            try
            {
                venmTraceLineColor = genmTraceLineColor.clrNotValid;

                if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
                    mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 1, venmTraceLineColor);
                
                // The handler's bool result is discarded. Exceptions are traced, not rethrown to
                // Call.
                Handler.Invoke((IHTMLEventObj)objEvent);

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

                // This is what ends the wait loop in WaitToFinishWork.
                mblnProcessing = false;
            }

        }

        #endregion Private Methods

    }
}
