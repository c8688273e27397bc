/*
 * Subscribes a handler object to each chosen event type of one SHDocVw browser, and turns every
 * event it receives into a call on a fresh STA worker thread. Each handler copies the event's ref
 * arguments into locals that the worker's anonymous method captures. RaiseOnSTAThread starts a
 * CWebBrowserEventThread and keeps the browser's thread pumping messages until that worker returns
 * or parks. The handler then writes the locals back into the ref arguments. Parked workers sit in
 * mcolSTAThreads, guarded by a lock, until RemoveSTAThread or Dispose wakes them.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using EvlaRo;
using FTTimer;
using GalvoTra;

namespace QuataTia
{
	/// <summary>
	/// Receives one browser window's events (SHDocVw.DWebBrowserEvents2) and hands each one to its
	/// own STA worker thread, which raises this object's event of the same name with the worker's
	/// thread ID. The browser's thread waits until the subscribers have returned, so ref values
	/// (Cancel, URL, ...) go back to the browser. A DocumentComplete subscriber that sets
	/// blnKeepThreadAlive keeps its worker parked, under the key of its thread ID, until
	/// RemoveSTAThread or Dispose releases it.
	/// </summary>
	public class CWebBrowserEventHandler : IDisposable
	{
		#region Event Variables
		/// <summary>
		/// Each event is raised on a worker thread, not on the browser's thread. Its arguments
		/// include that worker's managed thread ID, which is also the key RemoveSTAThread expects.
		/// </summary>
		public event DWebBrowserEvent_BeforeNavigate2 BeforeNavigate2;
		public event DWebBrowserEvent_DocumentComplete DocumentComplete;
		public event DWebBrowserEvent_DownloadBegin DownloadBegin;
		public event DWebBrowserEvent_DownloadComplete DownloadComplete;
		public event DWebBrowserEvent_FileDownload FileDownload;
		public event DWebBrowserEvent_NavigateComplete2 NavigateComplete2;
		public event DWebBrowserEvent_NewWindow2 NewWindow2;
		public event DWebBrowserEvent_ProgressChange ProgressChange;
		#endregion

		#region Module Variables
		/// <summary>
		/// The work receives the worker's thread ID and may set blnKeepThreadAlive to park the
		/// worker after returning. Only the DocumentComplete work hands that flag on to
		/// subscribers; every other event's work leaves it false.
		/// </summary>
		private delegate void DSTAWork(int intWebBrowserEventThreadID, ref bool blnKeepThreadAlive);

		private EvlaRo.CDiag mobjDiagnostics;
		/// <summary>
		/// The value stays -1 until the owner sets Cookie. In this class only Trace reads it.
		/// </summary>
		private int mintCookie = -1;
		/// <summary>
		/// The browser whose events are wanted, and the one the handlers below are attached to.
		/// They differ after WebBrowser is given another browser, until AddEventHandler runs again.
		/// </summary>
		private SHDocVw.WebBrowser mobjWebBrowser;
		/// <summary>
		/// This is null until the first successful AddEventHandler. RemoveEventHandler always
		/// detaches from this browser, never from mobjWebBrowser.
		/// </summary>
		private SHDocVw.WebBrowser mobjEventSource;

		/// <summary>
		/// A non-null field means that handler is attached to mobjEventSource. Keeping the delegate
		/// instance lets -= remove the same object that += added.
		/// </summary>
		private SHDocVw.DWebBrowserEvents2_BeforeNavigate2EventHandler mobjBeforeNavigate2Handler;
		private SHDocVw.DWebBrowserEvents2_DocumentCompleteEventHandler mobjDocumentCompleteHandler;
		private SHDocVw.DWebBrowserEvents2_DownloadBeginEventHandler mobjDownloadBeginHandler;
		private SHDocVw.DWebBrowserEvents2_DownloadCompleteEventHandler mobjDownloadCompleteHandler;
		private SHDocVw.DWebBrowserEvents2_FileDownloadEventHandler mobjFileDownloadHandler;
		private SHDocVw.DWebBrowserEvents2_NavigateComplete2EventHandler mobjNavigateComplete2Handler;
		private SHDocVw.DWebBrowserEvents2_NewWindow2EventHandler mobjNewWindow2Handler;
		private SHDocVw.DWebBrowserEvents2_ProgressChangeEventHandler mobjProgressChangeHandler;

		/// <summary>Parked workers by key (their thread ID as a string).</summary>
		private readonly Dictionary<string, CWebBrowserEventThread> mcolSTAThreads = new Dictionary<string, CWebBrowserEventThread>();
		/// <summary>
		/// Once true, a later Dispose does nothing.
		/// </summary>
		private bool mblnDisposedValue;
		#endregion

		#region Class Properties
		public EvlaRo.CDiag Diagnostics
		{
			get { return mobjDiagnostics; }
			set { mobjDiagnostics = value; }
		}

		/// <summary>The owning browser's cookie; it appears in the trace lines.</summary>
		public int Cookie
		{
			get { return mintCookie; }
			set { mintCookie = value; }
		}

		/// <summary>
		/// Another browser detaches the handlers from the previous one; AddEventHandler attaches
		/// them to the new one.
		/// </summary>
		public SHDocVw.WebBrowser WebBrowser
		{
			get { return mobjWebBrowser; }
			set
			{
				// The new value is compared with the browser the handlers sit on, not with the
				// previous WebBrowser value. Assigning that same browser keeps the handlers, while
				// any other value, null included, detaches every known type.
				if (!ReferenceEquals(value, mobjEventSource))
				{
					foreach (genmWebBrowserEventType venmType in Enum.GetValues(typeof(genmWebBrowserEventType)))
					{
						if (venmType != genmWebBrowserEventType.Unknown)
						{
							RemoveEventHandler(venmType);
						}
					}
				}
				// No handler is attached to the new browser here. The caller must call
				// AddEventHandler for each type it wants.
				mobjWebBrowser = value;
			}
		}
		#endregion

		#region Constructors and Destructors
		public CWebBrowserEventHandler()
		{
		}

		/// <summary>
		/// The finalizer runs only when Dispose was never called. Dispose(false) does the same
		/// cleanup as Dispose(true), including waking parked workers.
		/// </summary>
		~CWebBrowserEventHandler()
		{
			Dispose(false);
		}

		protected virtual void Dispose(bool blnDisposing)
		{
			try
			{
				if (!mblnDisposedValue)
				{
					Trace("Dispose -> blnDisposing = " + blnDisposing.ToString(), false);
					foreach (genmWebBrowserEventType venmType in Enum.GetValues(typeof(genmWebBrowserEventType)))
					{
						if (venmType != genmWebBrowserEventType.Unknown)
						{
							RemoveEventHandler(venmType);
						}
					}

					// The keys are copied under the lock and the workers released outside it.
					// RemoveSTAThread takes the same lock, and each Release may block up to 3000
					// ms in Join.
					List<string> colKeys;
					lock (mcolSTAThreads)
					{
						colKeys = new List<string>(mcolSTAThreads.Keys);
					}
					foreach (string strKey in colKeys)
					{
						RemoveSTAThread(strKey);
					}

					mobjWebBrowser = null;
					mobjEventSource = null;
					mobjDiagnostics = null;
				}
				// An exception thrown earlier in the body skips this line. The flag then stays
				// false, so a later Dispose runs the cleanup again.
				mblnDisposedValue = true;
			}
			catch (Exception ex)
			{
				Trace("Error: [" + ex.ToString() + "]", true);
			}
		}

		public void Dispose()
		{
			Dispose(true);
			// After an explicit Dispose the finalizer has nothing left to do.
			GC.SuppressFinalize(this);
		}
		#endregion

		#region Other Methods
		/// <summary>
		/// Attaches the handler for one event type to WebBrowser. Returns true when it is attached
		/// (also when it already was), false without a browser or for an unknown type.
		/// </summary>
		public bool AddEventHandler(genmWebBrowserEventType venmWebBrowserEventType)
		{
			try
			{
				if (mobjWebBrowser == null)
				{
					Trace(venmWebBrowserEventType.ToString() + " -> WebBrowser == null -> ABORT!", false);
					return false;
				}
				// If WebBrowser now names another browser, this type's handler comes off
				// mobjEventSource first and its field is cleared. The null check below then
				// attaches a new delegate to the new browser.
				if (!ReferenceEquals(mobjEventSource, mobjWebBrowser))
				{
					// Handlers still on a previous browser come off it first.
					RemoveEventHandler(venmWebBrowserEventType);
				}
				SHDocVw.WebBrowser objBrowser = mobjWebBrowser;

				switch (venmWebBrowserEventType)
				{
					case genmWebBrowserEventType.BeforeNavigate2:
						// A second call for an attached type finds the field set and attaches
						// nothing, so a subscriber is raised once per browser event.
						if (mobjBeforeNavigate2Handler == null)
						{
							mobjBeforeNavigate2Handler = new SHDocVw.DWebBrowserEvents2_BeforeNavigate2EventHandler(HandleBeforeNavigate2);
							objBrowser.BeforeNavigate2 += mobjBeforeNavigate2Handler;
						}
						break;
					case genmWebBrowserEventType.DocumentComplete:
						if (mobjDocumentCompleteHandler == null)
						{
							mobjDocumentCompleteHandler = new SHDocVw.DWebBrowserEvents2_DocumentCompleteEventHandler(HandleDocumentComplete);
							objBrowser.DocumentComplete += mobjDocumentCompleteHandler;
						}
						break;
					case genmWebBrowserEventType.DownloadBegin:
						if (mobjDownloadBeginHandler == null)
						{
							mobjDownloadBeginHandler = new SHDocVw.DWebBrowserEvents2_DownloadBeginEventHandler(HandleDownloadBegin);
							objBrowser.DownloadBegin += mobjDownloadBeginHandler;
						}
						break;
					case genmWebBrowserEventType.DownloadComplete:
						if (mobjDownloadCompleteHandler == null)
						{
							mobjDownloadCompleteHandler = new SHDocVw.DWebBrowserEvents2_DownloadCompleteEventHandler(HandleDownloadComplete);
							objBrowser.DownloadComplete += mobjDownloadCompleteHandler;
						}
						break;
					case genmWebBrowserEventType.FileDownload:
						if (mobjFileDownloadHandler == null)
						{
							mobjFileDownloadHandler = new SHDocVw.DWebBrowserEvents2_FileDownloadEventHandler(HandleFileDownload);
							objBrowser.FileDownload += mobjFileDownloadHandler;
						}
						break;
					case genmWebBrowserEventType.NavigateComplete2:
						if (mobjNavigateComplete2Handler == null)
						{
							mobjNavigateComplete2Handler = new SHDocVw.DWebBrowserEvents2_NavigateComplete2EventHandler(HandleNavigateComplete2);
							objBrowser.NavigateComplete2 += mobjNavigateComplete2Handler;
						}
						break;
					case genmWebBrowserEventType.NewWindow2:
						if (mobjNewWindow2Handler == null)
						{
							mobjNewWindow2Handler = new SHDocVw.DWebBrowserEvents2_NewWindow2EventHandler(HandleNewWindow2);
							objBrowser.NewWindow2 += mobjNewWindow2Handler;
						}
						break;
					case genmWebBrowserEventType.ProgressChange:
						if (mobjProgressChangeHandler == null)
						{
							mobjProgressChangeHandler = new SHDocVw.DWebBrowserEvents2_ProgressChangeEventHandler(HandleProgressChange);
							objBrowser.ProgressChange += mobjProgressChangeHandler;
						}
						break;
					default:
						Trace(venmWebBrowserEventType.ToString() + " -> Unrecognized Event Type!", false);
						return false;
				}
				// The source is recorded only after a known type, because the default case returns
				// before reaching here.
				mobjEventSource = objBrowser;
				return true;
			}
			catch (Exception ex)
			{
				Trace(venmWebBrowserEventType.ToString() + " -> Error: [" + ex.ToString() + "]", true);
				return false;
			}
		}

		/// <summary>
		/// Detaches the handler for one event type from the browser it was attached to. Returns
		/// true for a known type, also when nothing was attached.
		/// </summary>
		public bool RemoveEventHandler(genmWebBrowserEventType venmWebBrowserEventType)
		{
			SHDocVw.WebBrowser objBrowser = mobjEventSource;

			try
			{
				// Each case clears its field even when no browser was recorded, so the next
				// AddEventHandler attaches that type anew.
				switch (venmWebBrowserEventType)
				{
					case genmWebBrowserEventType.BeforeNavigate2:
						if (mobjBeforeNavigate2Handler != null && objBrowser != null) objBrowser.BeforeNavigate2 -= mobjBeforeNavigate2Handler;
						mobjBeforeNavigate2Handler = null;
						return true;
					case genmWebBrowserEventType.DocumentComplete:
						if (mobjDocumentCompleteHandler != null && objBrowser != null) objBrowser.DocumentComplete -= mobjDocumentCompleteHandler;
						mobjDocumentCompleteHandler = null;
						return true;
					case genmWebBrowserEventType.DownloadBegin:
						if (mobjDownloadBeginHandler != null && objBrowser != null) objBrowser.DownloadBegin -= mobjDownloadBeginHandler;
						mobjDownloadBeginHandler = null;
						return true;
					case genmWebBrowserEventType.DownloadComplete:
						if (mobjDownloadCompleteHandler != null && objBrowser != null) objBrowser.DownloadComplete -= mobjDownloadCompleteHandler;
						mobjDownloadCompleteHandler = null;
						return true;
					case genmWebBrowserEventType.FileDownload:
						if (mobjFileDownloadHandler != null && objBrowser != null) objBrowser.FileDownload -= mobjFileDownloadHandler;
						mobjFileDownloadHandler = null;
						return true;
					case genmWebBrowserEventType.NavigateComplete2:
						if (mobjNavigateComplete2Handler != null && objBrowser != null) objBrowser.NavigateComplete2 -= mobjNavigateComplete2Handler;
						mobjNavigateComplete2Handler = null;
						return true;
					case genmWebBrowserEventType.NewWindow2:
						if (mobjNewWindow2Handler != null && objBrowser != null) objBrowser.NewWindow2 -= mobjNewWindow2Handler;
						mobjNewWindow2Handler = null;
						return true;
					case genmWebBrowserEventType.ProgressChange:
						if (mobjProgressChangeHandler != null && objBrowser != null) objBrowser.ProgressChange -= mobjProgressChangeHandler;
						mobjProgressChangeHandler = null;
						return true;
					default:
						return false;
				}
			}
			catch (Exception ex)
			{
				Trace(venmWebBrowserEventType.ToString() + " -> Error: [" + ex.ToString() + "]", true);
				return false;
			}
		}

		/// <summary>
		/// Releases the parked worker with this key (its thread ID) and drops it. False when no
		/// worker is kept under the key.
		/// </summary>
		public bool RemoveSTAThread(string strKey)
		{
			CWebBrowserEventThread objThread;

			lock (mcolSTAThreads)
			{
				// The entry leaves the dictionary under the lock, so two callers with the same key
				// cannot both release one worker. The key is the thread ID as a decimal string,
				// for example "17" for ManagedThreadId 17.
				if (strKey == null || !mcolSTAThreads.TryGetValue(strKey, out objThread))
				{
					return false;
				}
				mcolSTAThreads.Remove(strKey);
			}
			Trace("RemoveSTAThread(" + strKey + ") -> Release the parked worker", false);
			objThread.Release();
			return true;
		}
		#endregion

		#region Internal Event Handling Methods
		/// <summary>
		/// An anonymous method cannot capture ref parameters, so every ref argument is copied into
		/// a local that the work captures. The subscribers' changes reach the browser only because
		/// RaiseOnSTAThread blocks until the worker returns or parks.
		/// </summary>
		private void HandleBeforeNavigate2(object pDisp, ref object URL, ref object Flags, ref object TargetFrameName, ref object PostData, ref object Headers, ref bool Cancel)
		{
			object objURL = URL, objFlags = Flags, objTargetFrameName = TargetFrameName, objPostData = PostData, objHeaders = Headers;
			bool blnCancel = Cancel;
			RaiseOnSTAThread(genmWebBrowserEventType.BeforeNavigate2, delegate (int intID, ref bool blnKeep)
			{
				// The event is read once into a local, so a subscriber that unsubscribes between
				// the null check and the call cannot leave a null delegate to invoke.
				DWebBrowserEvent_BeforeNavigate2 objEvent = BeforeNavigate2;
				if (objEvent != null) objEvent(pDisp, ref objURL, ref objFlags, ref objTargetFrameName, ref objPostData, ref objHeaders, ref blnCancel, intID);
			});
			// For example, a subscriber that set Cancel to true on the worker hands true back to
			// the browser here.
			URL = objURL; Flags = objFlags; TargetFrameName = objTargetFrameName; PostData = objPostData; Headers = objHeaders;
			Cancel = blnCancel;
		}

		/// <summary>
		/// Only this event passes the worker's blnKeep to subscribers. Setting it true parks the
		/// worker, and RaiseOnSTAThread then stores it under its thread ID.
		/// </summary>
		private void HandleDocumentComplete(object pDisp, ref object URL)
		{
			object objURL = URL;
			RaiseOnSTAThread(genmWebBrowserEventType.DocumentComplete, delegate (int intID, ref bool blnKeep)
			{
				DWebBrowserEvent_DocumentComplete objEvent = DocumentComplete;
				if (objEvent != null) objEvent(pDisp, ref objURL, intID, ref blnKeep);
			});
			URL = objURL;
		}

		/// <summary>
		/// There is nothing to hand back, yet the browser's thread still waits here until the
		/// subscribers finish or the wait times out.
		/// </summary>
		private void HandleDownloadBegin()
		{
			RaiseOnSTAThread(genmWebBrowserEventType.DownloadBegin, delegate (int intID, ref bool blnKeep)
			{
				DWebBrowserEvent_DownloadBegin objEvent = DownloadBegin;
				if (objEvent != null) objEvent(intID);
			});
		}

		private void HandleDownloadComplete()
		{
			RaiseOnSTAThread(genmWebBrowserEventType.DownloadComplete, delegate (int intID, ref bool blnKeep)
			{
				DWebBrowserEvent_DownloadComplete objEvent = DownloadComplete;
				if (objEvent != null) objEvent(intID);
			});
		}

		/// <summary>
		/// Cancel is copied back after the wait, so a subscriber can stop the download.
		/// </summary>
		private void HandleFileDownload(bool ActiveDocument, ref bool Cancel)
		{
			bool blnCancel = Cancel;
			RaiseOnSTAThread(genmWebBrowserEventType.FileDownload, delegate (int intID, ref bool blnKeep)
			{
				DWebBrowserEvent_FileDownload objEvent = FileDownload;
				if (objEvent != null) objEvent(ActiveDocument, ref blnCancel, intID);
			});
			Cancel = blnCancel;
		}

		private void HandleNavigateComplete2(object pDisp, ref object URL)
		{
			object objURL = URL;
			RaiseOnSTAThread(genmWebBrowserEventType.NavigateComplete2, delegate (int intID, ref bool blnKeep)
			{
				DWebBrowserEvent_NavigateComplete2 objEvent = NavigateComplete2;
				if (objEvent != null) objEvent(pDisp, ref objURL, intID);
			});
			URL = objURL;
		}

		/// <summary>
		/// ppDisp goes back as well, so the browser receives an object that a subscriber assigns
		/// for the new window.
		/// </summary>
		private void HandleNewWindow2(ref object ppDisp, ref bool Cancel)
		{
			object objDisp = ppDisp;
			bool blnCancel = Cancel;
			RaiseOnSTAThread(genmWebBrowserEventType.NewWindow2, delegate (int intID, ref bool blnKeep)
			{
				DWebBrowserEvent_NewWindow2 objEvent = NewWindow2;
				if (objEvent != null) objEvent(ref objDisp, ref blnCancel, intID);
			});
			ppDisp = objDisp;
			Cancel = blnCancel;
		}

		/// <summary>
		/// Both values arrive by value, so nothing is copied back.
		/// </summary>
		private void HandleProgressChange(int Progress, int ProgressMax)
		{
			RaiseOnSTAThread(genmWebBrowserEventType.ProgressChange, delegate (int intID, ref bool blnKeep)
			{
				DWebBrowserEvent_ProgressChange objEvent = ProgressChange;
				if (objEvent != null) objEvent(Progress, ProgressMax, intID);
			});
		}

		/// <summary>
		/// Runs objWork on a new STA worker and waits (handling window messages) until it has
		/// returned or parked, at most 60 s. A parked worker is kept under its thread ID.
		/// </summary>
		private void RaiseOnSTAThread(genmWebBrowserEventType venmWebBrowserEventType, DSTAWork objWork)
		{
			// A new worker is created for every event. One that ends without parking is not stored
			// and disappears once it exits.
			CWebBrowserEventThread objThread = new CWebBrowserEventThread(objWork, mobjDiagnostics);

			Trace(venmWebBrowserEventType.ToString() + " -> Start STA worker", false);
			// The call returns true only when the work set blnKeepThreadAlive. If 60000 ms pass
			// before the worker returns or parks, it returns false and this handler goes on
			// without waiting further.
			if (objThread.StartAndWait(60000))
			{
				lock (mcolSTAThreads)
				{
					// The indexer replaces an existing entry with the same key instead of throwing
					// ArgumentException as Add would.
					mcolSTAThreads[objThread.ThreadID.ToString()] = objThread;
				}
				Trace(venmWebBrowserEventType.ToString() + " -> ThreadID(" + objThread.ThreadID + ") -> blnKeepThreadAlive = True -> worker kept", false);
			}
		}

		private void Trace(string strDetail, bool blnIsError)
		{
			// The field is read once, so Dispose nulling it during the call does no harm.
			// GetCurrentMethod below names Trace itself, not the method that called it.
			CDiag objDiagnostics = mobjDiagnostics;
			if (objDiagnostics != null && objDiagnostics.IsTraceOn)
			{
				objDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + mintCookie + ") -> " + strDetail, 0, 0, blnIsError, blnIsError ? genmTraceLineColor.cRED : genmTraceLineColor.NoColor);
			}
		}
		#endregion

		/// <summary>
		/// One STA worker: runs its work once, then ends, or parks until Release when the work set
		/// blnKeepThreadAlive.
		/// </summary>
		private sealed class CWebBrowserEventThread
		{
			private readonly DSTAWork mobjWork;
			private readonly CDiag mobjDiagnostics;
			private readonly object mobjLockObject = new object();
			private Thread mobjThread;
			/// <summary>
			/// Both flags are written by the worker and polled by StartAndWait on another thread.
			/// volatile makes each poll see the latest write.
			/// </summary>
			private volatile bool mblnProcessing;
			private volatile bool mblnParked;
			/// <summary>
			/// This flag is read and written only under mobjLockObject, which makes it visible
			/// between the threads without volatile.
			/// </summary>
			private bool mblnReleased;
			private int mintThreadID;

			public CWebBrowserEventThread(DSTAWork objWork, CDiag objDiagnostics)
			{
				mobjWork = objWork;
				mobjDiagnostics = objDiagnostics;
			}

			public int ThreadID
			{
				get { return mintThreadID; }
			}

			/// <summary>Returns true when the worker parked (kept alive).</summary>
			public bool StartAndWait(double dblTimeout)
			{
				CHighPerformanceTimer objTimeout = new CHighPerformanceTimer();
				CHighPerformanceTimer objPause = new CHighPerformanceTimer();
				string strTimeoutError = "";

				// The flag is set before Start so the loop below cannot see false before the
				// worker has even begun.
				mblnProcessing = true;
				mobjThread = new Thread(ThreadWorker);
				// A background thread does not keep the process alive, which matters for a worker
				// that is parked and never released.
				mobjThread.IsBackground = true;
				// SetApartmentState only takes effect before Start. STA lets the work use
				// apartment-threaded COM objects.
				mobjThread.SetApartmentState(ApartmentState.STA);
				// ManagedThreadId is already fixed before Start, so the ID the work receives
				// matches the later dictionary key.
				mintThreadID = mobjThread.ManagedThreadId;
				mobjThread.Start();

				objTimeout.StartTimer();
				// Application.DoEvents keeps this thread's message queue moving while it waits.
				// COM calls that the worker makes on objects living on this thread arrive as
				// messages, so without the pump both threads could wait on each other.
				while (mblnProcessing)
				{
					if (objTimeout.CalculateElapsedTime(false, ref strTimeoutError) > dblTimeout)
					{
						break;
					}
					Application.DoEvents();
					objPause.Pause(5, 0);
				}
				// The result is false after a normal return, after an exception, or after a
				// time-out before the worker parked.
				return mblnParked;
			}

			public void Release()
			{
				lock (mobjLockObject)
				{
					// The flag is set under the lock before pulsing, so a worker that has not yet
					// reached Wait sees it in its loop and never blocks.
					mblnReleased = true;
					Monitor.PulseAll(mobjLockObject);
				}
				// The Join is skipped when Release runs on the worker itself, which would
				// otherwise wait on its own end.
				if (mobjThread != null && mobjThread != Thread.CurrentThread)
				{
					mobjThread.Join(3000);
				}
			}

			private void ThreadWorker()
			{
				bool blnKeepThreadAlive = false;

				try
				{
					// A subscriber's exception is caught below and traced, so it never reaches the
					// browser's thread.
					mobjWork(mintThreadID, ref blnKeepThreadAlive);
					if (blnKeepThreadAlive)
					{
						lock (mobjLockObject)
						{
							// Parked is set before Processing is cleared: the waiting caller reads
							// it as soon as Processing goes false.
							mblnParked = true;
							mblnProcessing = false;
							while (!mblnReleased)
							{
								// Wait gives up the lock while blocked, which lets Release enter,
								// set the flag and pulse.
								Monitor.Wait(mobjLockObject);
							}
						}
					}
				}
				catch (Exception ex)
				{
					if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "ThreadID(" + mintThreadID + ") -> Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.cRED);
					}
				}
				finally
				{
					// Every exit path lowers both flags: a normal return, a release or an
					// exception. This ends StartAndWait's loop even when the work threw.
					mblnParked = false;
					mblnProcessing = false;
				}
			}
		}
	}
}
