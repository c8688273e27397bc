/*
 * Relays the WindowRegistered and WindowRevoked events of a SHDocVw.ShellWindows object to this
 * class's own two events, through one worker object per event. AddEventHandler attaches two
 * handlers for each event type: one on the ShellWindows object and one on a
 * CShellWindowsEventHandlerThreads collection. When ShellWindows raises an event,
 * HandleWindowRegistered or HandleWindowRevoked builds a CShellWindowsEventHandlerThread for the
 * cookie, stores it in the collection and starts it. The collection's matching event is then
 * caught by a handler ending in STA, and that handler raises the public event. ShellWindows must
 * be assigned before AddEventHandler, and RemoveEventHandler and Dispose detach from whatever
 * object the property holds at that time. Each method here catches its own exceptions and only
 * traces them, and only when diagnostics are set and tracing is on.
 */
using GalvoTra;
using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;

namespace QuataTia
{
	/// <summary>
	/// Callers subscribe to the public events, assign ShellWindows and, if wanted, Diagnostics,
	/// call AddEventHandler for each event type, and call Dispose when done.
	/// </summary>
	public class CShellWindowsEventHandler : IDisposable
	{

		#region Event Variables
		/// <summary>
		/// Raised from HandleWindowRegisteredSTA with the cookie and two ref arguments; whatever a
		/// subscriber writes to them is passed back to the caller of that handler.
		/// </summary>
		public event DShellWindowsEvent_WindowRegistered WindowRegistered;
		/// <summary>
		/// Raised from HandleWindowRevokedSTA with only the cookie.
		/// </summary>
		public event DShellWindowsEvent_WindowRevoked WindowRevoked;
		#endregion


		#region Module Variables
		private SHDocVw.ShellWindows mobjShellWindows;
		/// <summary>
		/// Created in the constructor and shared by every worker this instance starts. It holds the
		/// workers and is the source of the two events that reach the STA handlers.
		/// </summary>
		private CShellWindowsEventHandlerThreads mobjShellWindowsEventHandlerThreads;
		/// <summary>
		/// Optional: every trace call checks it for null first, and Dispose(bool) clears it, so
		/// nothing is traced after disposal.
		/// </summary>
		private EvlaRo.CDiag mobjDiagnostics;
		/// <summary>
		/// Kept so the handler given to ShellWindows can be removed later. Null means not attached,
		/// which AddEventHandler uses to avoid attaching twice.
		/// </summary>
		private SHDocVw.DShellWindowsEvents_WindowRegisteredEventHandler mobjWindowRegisteredHandler;
		/// <summary>
		/// Same role for the collection's WindowRegistered event: a non-null value means
		/// HandleWindowRegisteredSTA is attached.
		/// </summary>
		private DShellWindowsEvent_WindowRegistered mobjWindowRegisteredSTAHandler;
		private SHDocVw.DShellWindowsEvents_WindowRevokedEventHandler mobjWindowRevokedHandler;
		private DShellWindowsEvent_WindowRevoked mobjWindowRevokedSTAHandler;
		/// <summary>
		/// Set at the end of Dispose(bool) so its cleanup body runs once; it stays false if that
		/// body throws.
		/// </summary>
		private bool mblnDisposedValue;
		#endregion


		#region Class Properties
		public EvlaRo.CDiag Diagnostics
		{
			get { return mobjDiagnostics; }
			// Setting it after construction also updates the collection. Each new worker receives
			// the value current at the moment HandleWindowRegistered or HandleWindowRevoked
			// creates it.
			set
			{
				mobjDiagnostics = value;
				if (mobjShellWindowsEventHandlerThreads != null)
				{
					mobjShellWindowsEventHandlerThreads.Diagnostics = mobjDiagnostics;
				}
			}
		}

		/// <summary>
		/// Assign this before AddEventHandler and keep it until the handlers are removed, because
		/// removal uses whatever object this field holds at that time.
		/// </summary>
		public SHDocVw.ShellWindows ShellWindows
		{
			get { return mobjShellWindows; }
			set { mobjShellWindows = value; }
		}

		/// <summary>
		/// Read-only: the constructor creates the collection and Dispose(bool) sets the field to
		/// null, so it reads null after disposal.
		/// </summary>
		public CShellWindowsEventHandlerThreads ShellWindowsEventHandlerThreads
		{
			get { return mobjShellWindowsEventHandlerThreads; }
		}
		#endregion


		#region Constructors and Destructors
		/// <summary>
		/// If creating the collection throws, the exception is caught and the field stays null.
		/// Later calls that use the collection then fail inside their own catch blocks.
		/// </summary>
		public CShellWindowsEventHandler()
		{
			try
			{
				mobjShellWindowsEventHandlerThreads = new CShellWindowsEventHandlerThreads();
			}
			catch (Exception ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.cRED);
					}
				}
			}
		}

		/// <summary>
		/// Runs only when Dispose() was not called, since that call suppresses finalization. It
		/// passes false, so the collection is not disposed from here.
		/// </summary>
		~CShellWindowsEventHandler()
		{
			try
			{
				Dispose(false);
			}

			catch (Exception ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.cRED);
					}
				}
			}
		}

		/// <summary>
		/// Steps run in this order: trace, dispose the collection (explicit calls only), remove
		/// both ShellWindows handlers and both collection handlers, drop the references, and clear
		/// diagnostics last so the exit trace can still be written.
		/// </summary>
		protected virtual void Dispose(bool blnDisposing)
		{
			genmTraceLineColor enmTemp = genmTraceLineColor.cBLACK;

			try
			{
				// A second call skips the whole body, because the flag is set at the end of a
				// successful run.
				if (mblnDisposedValue == false)
				{
					if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn == true)
						{
							mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, enmTemp);
							if (blnDisposing == true)
							{
								mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnDisposing = True -> Explicitly called programmatically", 0, 0, false, enmTemp);
							}
							else
							{
								mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnDisposing = False -> Called by Garbage Collection via Finalize() method", 0, 0, false, enmTemp);
							}
						}
					}

					// The worker threads are stopped before the event handlers are detached; the
					// finalizer leaves them to their own finalizers.
					if (blnDisposing == true && mobjShellWindowsEventHandlerThreads != null)
					{ // Stop and Dispose ALL STA Threads that launched Event Handlers
						if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn == true)
							{
								mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Stop and Dispose ALL STA Threads for ShellWindows Event Handlers", 0, 0, false, enmTemp);
							}
						}
						mobjShellWindowsEventHandlerThreads.Dispose();
					} 

					if (mobjWindowRegisteredHandler != null)
					{ 
						if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn == true)
							{
								mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WindowRegistered -> Remove Existing Handler", 0, 0, false, enmTemp);
							}
						}
						// The ShellWindows handler is removed from the stored ShellWindows. This is
						// why mobjShellWindows is cleared only after both removals.
						mobjShellWindows.WindowRegistered -= new SHDocVw.ShellWindowsEventHandler(mobjWindowRegisteredHandler);
						mobjWindowRegisteredHandler = null;
					}
					else if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn == true)
						{
							mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WindowRegistered -> No Handler", 0, 0, false, enmTemp);
						}
					}

					// The handler is removed from the collection even though it may have been
					// disposed above; the collection object is still referenced through the field
					// until it is cleared below.
					if (mobjWindowRegisteredSTAHandler != null) 
					{ 
						if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn == true)
							{
								mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WindowRegistered -> Remove Existing STA Handler", 0, 0, false, enmTemp);
							}
						}
						mobjShellWindowsEventHandlerThreads.WindowRegistered -= mobjWindowRegisteredSTAHandler;
						mobjWindowRegisteredSTAHandler = null;
					}
					else if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn == true)
						{
							mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WindowRegistered -> No STA Handler", 0, 0, false, enmTemp);
						}
					}

					if (mobjWindowRevokedHandler != null)
					{ 
						if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn == true)
							{
								mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WindowRevoked -> Remove Existing Handler", 0, 0, false, enmTemp);
							}
						}
						mobjShellWindows.WindowRevoked -= new SHDocVw.ShellWindowsEventHandler(mobjWindowRevokedHandler);
						mobjWindowRevokedHandler = null;
					}
					else if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn == true)
						{
							mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WindowRevoked -> No Handler", 0, 0, false, enmTemp);
						}
					}

					if (mobjWindowRevokedSTAHandler != null)
					{ 
						if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn == true)
							{
								mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WindowRevoked -> Remove Existing STA Handler", 0, 0, false, enmTemp);
							}
						}
						mobjShellWindowsEventHandlerThreads.WindowRevoked -= mobjWindowRevokedSTAHandler;
						mobjWindowRevokedSTAHandler = null;
					}
					else if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn == true)
						{
							mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WindowRegistered -> No STA Handler", 0, 0, false, enmTemp);
						}
					}

					// Cleared only after both collection handlers are removed, since those
					// removals reach the collection through this field.
					mobjShellWindowsEventHandlerThreads = null;

					mobjShellWindows = null;

					if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn == true)
						{
							mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, enmTemp);
						}
					}
					// Cleared last so the exit trace above still has a target; no trace is written
					// for this instance after this.
					mobjDiagnostics = null;
				}
				
				// Reached only if nothing above threw. An exception skips the remaining steps and
				// leaves the flag false, so a later call runs the whole sequence again.
				mblnDisposedValue = true;
			}

			catch (Exception ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.cRED);
					}
				}
			}
		}
		#endregion


		#region IDisposable Methods
		/// <summary>
		/// Explicit cleanup disposes the collection as well, then suppresses the finalizer.
		/// Dispose(true) catches its own errors, so SuppressFinalize still runs after a failed
		/// cleanup.
		/// </summary>
		public void Dispose()
		{
			try
			{
				Dispose(true);
				GC.SuppressFinalize(this);
			}
			catch (Exception ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.cRED);
					}
				}
			}
		}
		#endregion


		#region Other Methods
		/// <summary>
		/// Attaches the ShellWindows handler and the worker-level handler for one event type, the
		/// counterpart of RemoveEventHandler. ShellWindows must be assigned first. Returns true
		/// for either known type, also when its handlers were already attached.
		/// </summary>
		public bool AddEventHandler(genmShellWindowsEventType venmShellWindowsEventType)
		{
			genmTraceLineColor enmTemp = genmTraceLineColor.cBLACK;
			// Stays false for an unrecognized type, or when an exception is thrown before the
			// break.
			bool blnTemp = false;

			try
			{
				if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
				{
					mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), venmShellWindowsEventType.ToString(), 0, enmTemp);
				}

				switch (venmShellWindowsEventType)
				{
					case genmShellWindowsEventType.cWINDOWREGISTERED:
						// Each of the two handlers is checked on its own, so a second call for the
						// same type attaches nothing new and still returns true.
						if (mobjWindowRegisteredHandler == null)
						{
							// The stand-in ShellWindows raises plain .NET events; the stored
							// delegate is wrapped in its delegate type, and RemoveEventHandler
							// removes an equal wrapper.
							mobjWindowRegisteredHandler = new SHDocVw.DShellWindowsEvents_WindowRegisteredEventHandler(HandleWindowRegistered);
							mobjShellWindows.WindowRegistered += new SHDocVw.ShellWindowsEventHandler(mobjWindowRegisteredHandler);
						}
						// Without this collection-side handler, HandleWindowRegisteredSTA never
						// runs and the public WindowRegistered event is never raised.
						if (mobjWindowRegisteredSTAHandler == null)
						{
							mobjWindowRegisteredSTAHandler = new DShellWindowsEvent_WindowRegistered(HandleWindowRegisteredSTA);
							mobjShellWindowsEventHandlerThreads.WindowRegistered += mobjWindowRegisteredSTAHandler;
						}
						blnTemp = true;
						break;

					case genmShellWindowsEventType.cWINDOWREVOKED:
						// Same pair of attachments for WindowRevoked, each guarded by its own null
						// check.
						if (mobjWindowRevokedHandler == null)
						{
							mobjWindowRevokedHandler = new SHDocVw.DShellWindowsEvents_WindowRevokedEventHandler(HandleWindowRevoked);
							mobjShellWindows.WindowRevoked += new SHDocVw.ShellWindowsEventHandler(mobjWindowRevokedHandler);
						}
						if (mobjWindowRevokedSTAHandler == null)
						{
							mobjWindowRevokedSTAHandler = new DShellWindowsEvent_WindowRevoked(HandleWindowRevokedSTA);
							mobjShellWindowsEventHandlerThreads.WindowRevoked += mobjWindowRevokedSTAHandler;
						}
						blnTemp = true;
						break;

					default:
						// An unknown value attaches nothing, and the method returns false.
						if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
						{
							mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "venmShellWindowsEventType=" + venmShellWindowsEventType.ToString() + " -> Unrecognized Event Type!", 0, 0, false, enmTemp);
						}
						break;
				}
			}
			catch (Exception ex)
			{
				if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
				{
					mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.cRED);
				}
			}
			finally
			{
				// Traces the return value in finally so the line is written on both the normal
				// path and the exception path.
				if (mobjDiagnostics != null && mobjDiagnostics.IsTraceOn == true)
				{
					mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), "Return = " + blnTemp.ToString(), 0, enmTemp);
				}
			}

			return blnTemp;
		}

		/// <summary>
		/// Detaches both handlers for one event type. It returns true for either known type whether
		/// or not they were attached, and false for an unknown type or an exception that reaches
		/// the outer catch.
		/// </summary>
		public bool RemoveEventHandler(genmShellWindowsEventType venmShellWindowsEventType)
		{
			genmTraceLineColor 	enmTemp = genmTraceLineColor.cBLACK;
			bool blnTemp = false;

			try
            {
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, enmTemp);
					}
				}

				switch (venmShellWindowsEventType)
				{
					case genmShellWindowsEventType.cWINDOWREGISTERED:
						if (mobjWindowRegisteredHandler != null)
						{
							if (mobjDiagnostics != null)
							{
								if (mobjDiagnostics.IsTraceOn == true)
								{
									mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), venmShellWindowsEventType.ToString() + " -> Remove Existing Handler", 0, 0, false, enmTemp);
								}
							}
							// The inner try stops a failure here from halting the rest: the field
							// is still cleared, the collection handler is still removed, and the
							// method still returns true.
							try
							{
								// The stored delegate is wrapped the same way as in
								// AddEventHandler, so the wrapper compares equal and is removed.
								mobjShellWindows.WindowRegistered -= new SHDocVw.ShellWindowsEventHandler(mobjWindowRegisteredHandler);
							}

							catch (Exception ex)
							{
								if (mobjDiagnostics != null)
								{
									if (mobjDiagnostics.IsTraceOn == true)
									{
										mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.cRED);
									}
								}
							}
							mobjWindowRegisteredHandler = null;
						}
						else if(mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn == true)
							{
								mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), venmShellWindowsEventType.ToString() + " -> No Handler", 0, 0, false, enmTemp);
							}
						}


						if (mobjWindowRegisteredSTAHandler != null) 
						{ 
							if (mobjDiagnostics != null)
							{
								if (mobjDiagnostics.IsTraceOn == true)
								{
									mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WindowRegistered -> Remove Existing STA Handler", 0, 0, false, enmTemp);
								}
							}
							mobjShellWindowsEventHandlerThreads.WindowRegistered -= mobjWindowRegisteredSTAHandler;
							mobjWindowRegisteredSTAHandler = null;
						}
						else if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn == true)
							{
								mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WindowRegistered -> No STA Handler", 0, 0, false, enmTemp);
							}
						}

						blnTemp = true;
						break;

					case genmShellWindowsEventType.cWINDOWREVOKED:
						if (mobjWindowRevokedHandler != null)
						{
							if (mobjDiagnostics != null)
							{
								if (mobjDiagnostics.IsTraceOn == true)
								{
									mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), venmShellWindowsEventType.ToString() + " -> Remove Existing Handler", 0, 0, false, enmTemp);
								}
							}
							try
							{
								mobjShellWindows.WindowRevoked -= new SHDocVw.ShellWindowsEventHandler(mobjWindowRevokedHandler);
							}

							catch (Exception ex)
							{
								if (mobjDiagnostics != null)
								{
									if (mobjDiagnostics.IsTraceOn == true)
									{
										mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.cRED);
									}
								}
							}
							mobjWindowRevokedHandler = null;
						}
						else if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn == true)
							{
								mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), venmShellWindowsEventType.ToString() + " -> No Handler", 0, 0, false, enmTemp);
							}
						}

						if (mobjWindowRevokedSTAHandler != null)
						{ 
							if (mobjDiagnostics != null)
							{
								if (mobjDiagnostics.IsTraceOn == true)
								{
									mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WindowRevoked -> Remove Existing STA Handler", 0, 0, false, enmTemp);
								}
							}
							mobjShellWindowsEventHandlerThreads.WindowRevoked -= mobjWindowRevokedSTAHandler;
							mobjWindowRevokedSTAHandler = null;
						}
						else if (mobjDiagnostics != null)
						{
							if (mobjDiagnostics.IsTraceOn == true)
							{
								mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "WindowRegistered -> No STA Handler", 0, 0, false, enmTemp);
							}
						}

						blnTemp = true;
						break;

					default:
						if (mobjDiagnostics != null)
                        {
							if (mobjDiagnostics.IsTraceOn == true)
							{
								mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "venmHTMLEventType=" + venmShellWindowsEventType.ToString() + " -> Unrecognized Event Type!", 0, 0, false, enmTemp);
							}
						}
						break;
				}

				// Returning inside try still runs the finally below, so the exit trace is written
				// after the return value is fixed.
				return blnTemp;
			}

			catch (Exception ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.cRED);
					}
				}

				return blnTemp;
			}

			finally
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, enmTemp);
					}
				}
			}
		}
		#endregion


		#region Internal Event Handling Methods
		/// <summary>
		/// Runs on whatever thread ShellWindows raises the event on, and its apartment state is
		/// traced. It does none of the relay work itself and hands the cookie to a new worker
		/// instead.
		/// </summary>
		private void HandleWindowRegistered(int intCookie)
		{
			genmTraceLineColor enmTemp = genmTraceLineColor.cBLACK;
			CShellWindowsEventHandlerThread objNewHTMLEventHandlerThread = null;

			try
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ") -> Thread = " + Thread.CurrentThread.GetApartmentState().ToString(), 2, enmTemp);
					}
				}

				// One worker per event: two registrations with cookies 5 and 6 leave two workers
				// in the collection until each is removed.
				objNewHTMLEventHandlerThread = new CShellWindowsEventHandlerThread(mobjShellWindows, GalvoTra.genmShellWindowsEventType.cWINDOWREGISTERED, intCookie, mobjDiagnostics);

				// The worker is stored before it is started, so a failed start can be undone below
				// by removing it under its Key.
				mobjShellWindowsEventHandlerThreads.AddSTAEventHandler(objNewHTMLEventHandlerThread);

				if (objNewHTMLEventHandlerThread.StartSTAThread() == false)
				{
					if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn == true)
						{
							mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ") -> Thread = " + Thread.CurrentThread.GetApartmentState().ToString() + " -> ThreadWorker was terminated -> Remove CShellWindowsEventHandlerThread(" + objNewHTMLEventHandlerThread.Key + ") from Collection", 2, 0, false, enmTemp);
						}
					}
					// A worker whose start reports false is taken out again, so it is not left in
					// the collection.
					mobjShellWindowsEventHandlerThreads.RemoveByStringKey(objNewHTMLEventHandlerThread.Key);
				}
			}

			catch (Exception ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ") -> Error: [" + ex.ToString() + "]", 2, 0, true, genmTraceLineColor.cRED);
					}
				}
			}

			finally
			{
				// Only the local reference is cleared; the collection still holds the worker.
				objNewHTMLEventHandlerThread = null;

				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ") -> Thread = " + Thread.CurrentThread.GetApartmentState().ToString(), 2, enmTemp);
					}
				}
			}
		}

		/// <summary>
		/// Attached to the collection's WindowRegistered event by AddEventHandler. It forwards the
		/// cookie and both ref arguments unchanged to the public WindowRegistered event.
		/// </summary>
		private void HandleWindowRegisteredSTA(int intCookie, ref SHDocVw.WebBrowser objWebBrowser, ref bool blnKeepThreadAlive)
		{
			genmTraceLineColor enmTemp = genmTraceLineColor.cBLACK;

			try
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ") -> Thread = " + Thread.CurrentThread.GetApartmentState().ToString(), 2, enmTemp);
						if (objWebBrowser == null)
						{
							mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ") -> objWebBrowser == null", 2, 0, true, genmTraceLineColor.cRED);
						}
						else
						{
							mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ") -> objWebBrowser != null", 2, 0, false, enmTemp);
						}

						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ") -> RaiseEvent -> WindowRegistered", 2, 0, false, enmTemp);
					}
				}

				// The ref arguments pass through every subscriber in order, each seeing the
				// previous one's writes, and the final values return to this handler's caller.
				// With no subscriber the call throws, the catch below traces it, and the ref
				// values come back as they went in.
				this.WindowRegistered(intCookie, ref objWebBrowser, ref blnKeepThreadAlive);
				return;
			}

			catch (Exception ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ") -> Error: [" + ex.ToString() + "]", 2, 0, true, genmTraceLineColor.cRED);
					}
				}
				return;
			}

			finally
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ")", 2, enmTemp);
					}
				}
			}
		}

		/// <summary>
		/// Same steps as HandleWindowRegistered, except that the worker is created for the cookie
		/// with the WindowRevoked type.
		/// </summary>
		private void HandleWindowRevoked(int intCookie)
		{
			genmTraceLineColor enmTemp = genmTraceLineColor.cBLACK;
			CShellWindowsEventHandlerThread objNewHTMLEventHandlerThread = null;

			try
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ")", 2, enmTemp);
					}
				}

				objNewHTMLEventHandlerThread = new CShellWindowsEventHandlerThread(mobjShellWindows, GalvoTra.genmShellWindowsEventType.cWINDOWREVOKED, intCookie, mobjDiagnostics);

				mobjShellWindowsEventHandlerThreads.AddSTAEventHandler(objNewHTMLEventHandlerThread);

				// As in the registered case, a worker whose start reports false is removed from
				// the collection again.
				if (objNewHTMLEventHandlerThread.StartSTAThread() == false)
				{
					if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn == true)
						{
							mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ") -> Thread = " + Thread.CurrentThread.GetApartmentState().ToString() + " -> ThreadWorker was terminated -> Remove CShellWindowsEventHandlerThread(" + objNewHTMLEventHandlerThread.Key + ") from Collection", 2, 0, false, enmTemp);
						}
					}
					mobjShellWindowsEventHandlerThreads.RemoveByStringKey(objNewHTMLEventHandlerThread.Key);
				}
			}

			catch (Exception ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ") -> Error: [" + ex.ToString() + "]", 2, 0, true, genmTraceLineColor.cRED);
					}
				}
			}

			finally
			{
				objNewHTMLEventHandlerThread = null;

				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ")", 2, enmTemp);
					}
				}
			}
		}

		/// <summary>
		/// Attached to the collection's WindowRevoked event by AddEventHandler. It forwards only
		/// the cookie to the public WindowRevoked event, which has no ref arguments.
		/// </summary>
		private void HandleWindowRevokedSTA(int intCookie)
		{
			genmTraceLineColor enmTemp = genmTraceLineColor.cBLACK;

			try
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ")", 2, enmTemp);
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ") -> RaiseEvent -> WindowRevoked", 2, 0, false, enmTemp);
					}
				}

				// With no subscriber this call throws, and the catch below only traces it.
				this.WindowRevoked(intCookie);
				return;
			}

			catch (Exception ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ") -> Error: [" + ex.ToString() + "]", 2, 0, true, genmTraceLineColor.cRED);
					}
				}
				return;
			}

			finally
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn == true)
					{
						mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), "Cookie(" + intCookie.ToString() + ")", 2, enmTemp);
					}
				}
			}
		}
		#endregion
	}
}
