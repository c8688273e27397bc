/*
 * Bridges DOM events of an MSHTML document into ordinary .NET events. AddEventHandler creates one
 * helper object per event type, subscribes a private Handle method to its Handler delegate, and
 * stores that object as the document's matching on-event property. When the document fires, the
 * Handle method traces the event object and raises the public event of the same name.
 * RemoveEventHandler and Dispose undo this per event type. HTMLDoc, Diagnostics and
 * SessionSettings must be set before AddEventHandler, because each helper receives them only when
 * it is created.
 */
using System;

using FTTimer;

using GalvoTra;

using EvlaRo;

using JalriRel;


using mshtml;

namespace QuataTia
{
	/// <summary>
	/// Owns up to ten helper objects, one per supported event type, and the document reference they
	/// are attached to. All tracing is optional and happens only when Diagnostics is set and
	/// reports IsTraceOn. Callers subscribe to the public events and then call AddEventHandler for
	/// each event type they want to receive. Calling AddEventHandler alone does not subscribe the
	/// caller to anything.
	/// </summary>
	public class CHTMLDocEventHandler : IDisposable
	{
		// Declare an event delegate:
		public delegate void DHTMLDocEvent(IHTMLEventObj obj);

		/// <summary>
		/// Each public event is raised by the matching private Handle method without a null check.
		/// If no subscriber is attached, the call throws and that method's catch block traces the
		/// error instead of letting it reach the document.
		/// </summary>
		public event DHTMLDocEvent OnClick;
		public event DHTMLDocEvent OnFocusIn;
		public event DHTMLDocEvent OnFocusOut;
		public event DHTMLDocEvent OnKeyDown;
		public event DHTMLDocEvent OnKeyPress;
		public event DHTMLDocEvent OnKeyUp;
		public event DHTMLDocEvent OnMouseDown;
		public event DHTMLDocEvent OnMouseMove;
		public event DHTMLDocEvent OnMouseOver;
		public event DHTMLDocEvent OnMouseUp;

		/// <summary>
		/// Shared tracing sink. Every trace call in the class is guarded by a null check and by
		/// IsTraceOn, so leaving this unset disables all logging without changing behaviour.
		/// </summary>
		private CDiag mobjDiagnostics;
		/// <summary>
		/// Document whose on-event properties receive the helper objects. AddEventHandler refuses
		/// to do anything while this is null, and Dispose clears it.
		/// </summary>
		private IHTMLDocument2 mobjHTMLDoc;
		/// <summary>
		/// Click uses the Funct helper type, whose Handler is a DHTMLEventFunct returning bool.
		/// HandleClick therefore returns a value, unlike most of the other handlers.
		/// </summary>
		private DHTMLEventHandlerFunctThread mobjOnClickHandler = null;
		/// <summary>
		/// Focus-in and focus-out helpers are attached through IHTMLDocument5, because onfocusin
		/// and onfocusout are defined on that interface and not on IHTMLDocument2.
		/// </summary>
		private DHTMLEventHandlerThread mobjOnFocusInHandler = null;
		private DHTMLEventHandlerThread mobjOnFocusOutHandler = null;
		private DHTMLEventHandlerThread mobjOnKeyDownHandler = null;
		/// <summary>
		/// Key press is the second event that uses the Funct helper type, paired with the
		/// bool-returning HandleKeyPress.
		/// </summary>
		private DHTMLEventHandlerFunctThread mobjOnKeyPressHandler = null;
		private DHTMLEventHandlerThread mobjOnKeyUpHandler = null;
		private DHTMLEventHandlerThread mobjOnMouseDownHandler = null;
		private DHTMLEventHandlerThread mobjOnMouseMoveHandler = null;
		private DHTMLEventHandlerThread mobjOnMouseOverHandler = null;
		private DHTMLEventHandlerThread mobjOnMouseUpHandler = null;
		/// <summary>
		/// Passed into every helper object at construction together with Diagnostics. Replacing
		/// this property later does not reach helpers that already exist.
		/// </summary>
		private CSessionSettings mobjSessionSettings;

		#region Common Diag Properties
		/// <summary>
		/// Setting this after handlers are added does not change what the existing helper objects
		/// received when they were created.
		/// </summary>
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
		#endregion Common Diag Properties
		#region Private data members

		/// <summary>
		/// Set this before calling AddEventHandler. Replacing it while handlers are attached leaves
		/// those helpers assigned to the old document, and RemoveEventHandler will then clear the
		/// properties on the new one.
		/// </summary>
		public IHTMLDocument2 HTMLDoc
		{
			get
			{
				return mobjHTMLDoc;
			}
			set
			{
				mobjHTMLDoc = value;
			}
		}

		/// <summary>
		/// Read only when a helper object is constructed in AddEventHandler. It is not used
		/// anywhere else in this class.
		/// </summary>
		public CSessionSettings SessionSettings
		{
			get
			{
				return mobjSessionSettings;
			}
			set
			{
				mobjSessionSettings = value;
			}
		}

		#endregion
		#region Constructor, Destructor, IDiosposable
		#region Constructor
		/// <summary>
		/// Takes no arguments. The document, diagnostics and session settings are all supplied
		/// afterwards through properties, and no handler is attached until AddEventHandler runs.
		/// </summary>
		public CHTMLDocEventHandler()
		{
		}
		#endregion
		#region Destructor

		/// <summary>
		/// Set only after a cleanup pass finishes without an exception. If Dispose throws partway
		/// through, the flag stays false and a later call retries. On that retry the helpers
		/// already nulled are skipped and only the rest are cleaned up.
		/// </summary>
		private bool mblnDisposedValue = false; // To detect redundant calls

		// IDisposable
		protected virtual void Dispose(bool blnDisposing)
		{
			// Dispose and the finalizer share this method. blnDisposing only changes which trace
			// line is written. The same helper cleanup runs on both paths.
			genmTraceLineColor tTraceColor = genmTraceLineColor.tlcAuto;
			try
			{

				// This guard makes repeated Dispose calls, and the finalizer after an explicit
				// Dispose, do nothing further.
				if (!this.mblnDisposedValue)
				{
					if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn)
						{
							mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 0, tTraceColor);
							// The branch only picks the trace message: true means Dispose() called
							// it, false means the finalizer did.
							if (blnDisposing)
							{
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "blnDisposing = True -> Explicitly called programmatically", 0, 0, false, tTraceColor, true);
							}
							else
							{
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "blnDisposing = False -> Called by Garbage Collection via Finalize() method", 0, 0, false, tTraceColor, true);
							}
						}
					}


					// Each helper is torn down in a fixed order. WaitToFinishWork comes first,
					// then the Handle method is unsubscribed, then the helper is disposed and its
					// field cleared. Unlike RemoveEventHandler, this path does not set the
					// document's onclick property back to null.
					if (mobjOnClickHandler != null)
					{
						// Dispose always passes true. RemoveEventHandler instead forwards the
						// caller's choice to the same method.
						this.mobjOnClickHandler.WaitToFinishWork(true);
						// A new delegate built on the same method and the same instance compares
						// equal to the one added earlier, so -= removes that subscription.
						if (mobjOnClickHandler.Handler != null)
						{
							mobjOnClickHandler.Handler -= new DHTMLEventFunct(HandleClick);
						}
						mobjOnClickHandler.Dispose();
						// Clearing the field means a second cleanup pass, after an exception later
						// in this method, skips a helper that is already disposed.
						mobjOnClickHandler = null;
					}

					// Same sequence as for click, using the plain DHTMLEvent delegate type. The
					// onfocusin property on IHTMLDocument5 is left untouched here.
					if (mobjOnFocusInHandler != null)
					{
						this.mobjOnFocusInHandler.WaitToFinishWork(true);
						if (mobjOnFocusInHandler.Handler != null)
						{
							mobjOnFocusInHandler.Handler -= new DHTMLEvent(HandleFocusIn);
						}
						mobjOnFocusInHandler.Dispose();
						mobjOnFocusInHandler = null;
					}

					// Focus-out teardown. As with the others, it is skipped when the helper was
					// never created or was already removed through RemoveEventHandler.
					if (mobjOnFocusOutHandler != null)
					{
						this.mobjOnFocusOutHandler.WaitToFinishWork(true);
						if (mobjOnFocusOutHandler.Handler != null)
						{
							mobjOnFocusOutHandler.Handler -= new DHTMLEvent(HandleFocusOut);
						}
						mobjOnFocusOutHandler.Dispose();
						mobjOnFocusOutHandler = null;
					}

					// Key-down teardown, identical in order to the click case.
					if (mobjOnKeyDownHandler != null)
					{
						this.mobjOnKeyDownHandler.WaitToFinishWork(true);
						if (mobjOnKeyDownHandler.Handler != null)
						{
							mobjOnKeyDownHandler.Handler -= new DHTMLEvent(HandleKeyDown);
						}
						mobjOnKeyDownHandler.Dispose();
						mobjOnKeyDownHandler = null;
					}

					// Key-press uses DHTMLEventFunct, matching the delegate type it was added with
					// in AddEventHandler. A mismatched delegate type here would not match the
					// stored subscription.
					if (mobjOnKeyPressHandler != null)
					{
						this.mobjOnKeyPressHandler.WaitToFinishWork(true);
						if (mobjOnKeyPressHandler.Handler != null)
						{
							mobjOnKeyPressHandler.Handler -= new DHTMLEventFunct(HandleKeyPress);
						}
						mobjOnKeyPressHandler.Dispose();
						mobjOnKeyPressHandler = null;
					}

					// Key-up teardown.
					if (mobjOnKeyUpHandler != null)
					{
						this.mobjOnKeyUpHandler.WaitToFinishWork(true);
						if (mobjOnKeyUpHandler.Handler != null)
						{
							mobjOnKeyUpHandler.Handler -= new DHTMLEvent(HandleKeyUp);
						}
						mobjOnKeyUpHandler.Dispose();
						mobjOnKeyUpHandler = null;
					}

					// Mouse-down teardown.
					if (mobjOnMouseDownHandler != null)
					{
						this.mobjOnMouseDownHandler.WaitToFinishWork(true);
						if (mobjOnMouseDownHandler.Handler != null)
						{
							mobjOnMouseDownHandler.Handler -= new DHTMLEvent(HandleMouseDown);
						}
						mobjOnMouseDownHandler.Dispose();
						mobjOnMouseDownHandler = null;
					}

					// Mouse-move teardown.
					if (mobjOnMouseMoveHandler != null)
					{
						this.mobjOnMouseMoveHandler.WaitToFinishWork(true);
						if (mobjOnMouseMoveHandler.Handler != null)
						{
							mobjOnMouseMoveHandler.Handler -= new DHTMLEvent(HandleMouseMove);
						}
						mobjOnMouseMoveHandler.Dispose();
						mobjOnMouseMoveHandler = null;
					}

					// Mouse-over teardown.
					if (mobjOnMouseOverHandler != null)
					{
						this.mobjOnMouseOverHandler.WaitToFinishWork(true);
						if (mobjOnMouseOverHandler.Handler != null)
						{
							mobjOnMouseOverHandler.Handler -= new DHTMLEvent(HandleMouseOver);
						}
						mobjOnMouseOverHandler.Dispose();
						mobjOnMouseOverHandler = null;
					}

					// Mouse-up teardown, the last of the ten helpers.
					if (mobjOnMouseUpHandler != null)
					{
						this.mobjOnMouseUpHandler.WaitToFinishWork(true);
						if (mobjOnMouseUpHandler.Handler != null)
						{
							mobjOnMouseUpHandler.Handler -= new DHTMLEvent(HandleMouseUp);
						}
						mobjOnMouseUpHandler.Dispose();
						mobjOnMouseUpHandler = null;
					}


					// The document and settings references are dropped only after every helper has
					// been torn down, since the helpers were created with them.
					mobjHTMLDoc = null;
					mobjSessionSettings = null;
					// The exit trace is written before mobjDiagnostics is cleared. After that
					// point no further tracing is possible from this instance.
					if (mobjDiagnostics != null)
					{
						if (mobjDiagnostics.IsTraceOn)
						{
							mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 0, tTraceColor);
						}
					}
					// Once cleared, any later call to AddEventHandler or RemoveEventHandler on
					// this instance runs silently. AddEventHandler also returns false, because
					// mobjHTMLDoc is now null as well.
					mobjDiagnostics = null;

				}
				// Sits outside the if block, so it is also set on the call that found the object
				// already disposed, which changes nothing.
				this.mblnDisposedValue = true;
			}
			catch (Exception Ex)
			{
				// An exception during cleanup is only traced, not rethrown, and it can be traced
				// only if mobjDiagnostics has not yet been cleared.
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
			}
		}

		/// <summary>
		/// Public disposal entry. It runs full cleanup and then stops the finalizer from running it
		/// again.
		/// </summary>
		public void Dispose()
		{
			try
			{
				// Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
				Dispose(true);
				// Reached whether or not Dispose(true) hit an internal error, because that method
				// catches its own exceptions.
				GC.SuppressFinalize(this);
			}
			catch (Exception Ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
			}
		}

		/// <summary>
		/// Runs only when Dispose() was never called, because Dispose() suppresses finalization. It
		/// goes through the same cleanup with blnDisposing false.
		/// </summary>
		~CHTMLDocEventHandler()
		{
			// Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
			try
			{
				// The flag check inside Dispose(bool) makes this do nothing if an earlier explicit
				// call already completed.
				Dispose(false);
			}
			catch (Exception Ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}

			}
		}

		#endregion
		#endregion
		#region Public Methods

		/// <summary>
		/// Attaches one event type to the document and returns whether a handler for that type is
		/// now in place. It returns true for a new attach, an existing attach, or a reattach. It
		/// returns false when HTMLDoc is null, when the type is not one of the ten handled cases,
		/// or when an exception occurs before the result is set.
		/// </summary>
		public bool AddEventHandler(genmHTMLEventType venmHTMLEventType)
		{
			// Starts as false, so the default case and any exception before a branch sets it both
			// report failure.
			bool AddEventHandlerRet = default;
			genmTraceLineColor tTraceColor = genmTraceLineColor.tlcAuto;
			try
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 0, tTraceColor);
					}
				}
				// Checked before the switch. Without a document there is no property to assign the
				// helper to, and the helper would be built around a null document.
				if (mobjHTMLDoc == null)
				{
					if (mobjDiagnostics != null )
					{
						if (mobjDiagnostics.IsTraceOn )
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> mobjHTMLDoc == null -> ABORT!", 0, 0, false, tTraceColor, true);
						}
					}
					// Returning here still runs the finally block below, so the trace exit line is
					// written even on this early abort.
					return false;
				}

				// Every case follows the same three-way pattern. With no helper yet, one is
				// created, subscribed and assigned. With a helper and a subscriber present,
				// nothing changes. With a helper but no subscriber, the Handle method is
				// subscribed again and the helper reassigned to the document.
				switch (venmHTMLEventType)
				{
					case genmHTMLEventType.hetClick:
						// First attach for this event type. Calling AddEventHandler twice in a row
						// takes this branch and then the next one, so the Handle method is never
						// subscribed twice.
						if (mobjOnClickHandler == null)
						{
							// The helper receives the current document, diagnostics and session
							// settings now. These values are what it keeps working with until
							// RemoveEventHandler or Dispose replaces it.
							mobjOnClickHandler = new DHTMLEventHandlerFunctThread(mobjHTMLDoc, genmHTMLEventType.hetClick, mobjDiagnostics, mobjSessionSettings);
							// Subscribe before assigning to the document, so the helper already
							// has a target by the time the document can fire it.
							mobjOnClickHandler.Handler += new DHTMLEventFunct(HandleClick);
							// The document stores the helper object itself as its onclick value.
							// This replaces whatever onclick value the page or other code had set
							// before.
							mobjHTMLDoc.onclick = mobjOnClickHandler;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Successfully Added Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							// Set only after the assignment succeeded. If onclick threw, the catch
							// below returns false, although the helper created above stays in the
							// field.
							AddEventHandlerRet = true;
						}
						else if (mobjOnClickHandler.Handler != null)
						{
							// Helper and subscription both exist, so the call is treated as
							// already satisfied and still returns true.
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Event Handler ALREADY EXISTS", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else
						{
							// The helper exists but its Handler is empty. The subscription and the
							// document property are restored without creating a new helper object.
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> mobjOnClickHandler != null -> mobjOnClickHandler.Handler == null -> Add Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							// Re-adding here is needed because RemoveEventHandler is not the only
							// way Handler can become null. Code outside this class with access to
							// the helper can clear it too.
							mobjOnClickHandler.Handler += new DHTMLEventFunct(HandleClick);
							// Reassigned as well, in case the document's onclick no longer points
							// at this helper.
							mobjHTMLDoc.onclick = mobjOnClickHandler;
							AddEventHandlerRet = true;
						}
						break;

					// Focus-in follows the same pattern, but the document property lives on
					// IHTMLDocument5. If the document object does not support that interface, the
					// cast throws and the method returns false.
					case genmHTMLEventType.hetFocusIn:
						if (mobjOnFocusInHandler == null)
						{
							// Built with the plain DHTMLEventHandlerThread type, because
							// HandleFocusIn returns nothing.
							mobjOnFocusInHandler = new DHTMLEventHandlerThread(mobjHTMLDoc, genmHTMLEventType.hetFocusIn, mobjDiagnostics, mobjSessionSettings);
							mobjOnFocusInHandler.Handler += new DHTMLEvent(HandleFocusIn);
							((IHTMLDocument5)mobjHTMLDoc).onfocusin = mobjOnFocusInHandler;
							// Reached only after the IHTMLDocument5 cast and the assignment on the
							// line above both succeeded.
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Successfully Added Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else if (mobjOnFocusInHandler.Handler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Event Handler ALREADY EXISTS", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else
						{
							// Reattach path for focus-in, again through the IHTMLDocument5 cast.
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> mobjOnFocusInHandler != null -> mobjOnFocusInHandler.Handler == null -> Add Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnFocusInHandler.Handler += new DHTMLEvent(HandleFocusIn);
							((IHTMLDocument5)mobjHTMLDoc).onfocusin = mobjOnFocusInHandler;
							AddEventHandlerRet = true;
						}
						break;

					// Focus-out mirrors focus-in, including the IHTMLDocument5 cast for
					// onfocusout.
					case genmHTMLEventType.hetFocusOut:
						if (mobjOnFocusOutHandler == null)
						{
							mobjOnFocusOutHandler = new DHTMLEventHandlerThread(mobjHTMLDoc, genmHTMLEventType.hetFocusOut, mobjDiagnostics, mobjSessionSettings);
							mobjOnFocusOutHandler.Handler += new DHTMLEvent(HandleFocusOut);
							((IHTMLDocument5)mobjHTMLDoc).onfocusout = mobjOnFocusOutHandler;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Successfully Added Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else if (mobjOnFocusOutHandler.Handler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Event Handler ALREADY EXISTS", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> mobjOnFocusOutHandler != null -> mobjOnFocusOutHandler.Handler == null -> Add Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnFocusOutHandler.Handler += new DHTMLEvent(HandleFocusOut);
							((IHTMLDocument5)mobjHTMLDoc).onfocusout = mobjOnFocusOutHandler;
							AddEventHandlerRet = true;
						}
						break;

					// Key-down uses the IHTMLDocument2 onkeydown property directly. The helper is
					// the plain thread type, with HandleKeyDown returning nothing.
					case genmHTMLEventType.hetKeyDown:
						if (mobjOnKeyDownHandler == null)
						{
							mobjOnKeyDownHandler = new DHTMLEventHandlerThread(mobjHTMLDoc, genmHTMLEventType.hetKeyDown, mobjDiagnostics, mobjSessionSettings);
							mobjOnKeyDownHandler.Handler += new DHTMLEvent(HandleKeyDown);
							mobjHTMLDoc.onkeydown = mobjOnKeyDownHandler;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Successfully Added Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else if (mobjOnKeyDownHandler.Handler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Event Handler ALREADY EXISTS", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> mobjOnKeyDownHandler != null -> mobjOnKeyDownHandler.Handler == null -> Add Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnKeyDownHandler.Handler += new DHTMLEvent(HandleKeyDown);
							mobjHTMLDoc.onkeydown = mobjOnKeyDownHandler;
							AddEventHandlerRet = true;
						}
						break;

					// Key-press is the second case, after click, that uses
					// DHTMLEventHandlerFunctThread and a bool-returning Handle method.
					case genmHTMLEventType.hetKeyPress:
						if (mobjOnKeyPressHandler == null)
						{
							mobjOnKeyPressHandler = new DHTMLEventHandlerFunctThread(mobjHTMLDoc, genmHTMLEventType.hetKeyPress, mobjDiagnostics, mobjSessionSettings);
							mobjOnKeyPressHandler.Handler += new DHTMLEventFunct(HandleKeyPress);
							mobjHTMLDoc.onkeypress = mobjOnKeyPressHandler;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Successfully Added Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else if (mobjOnKeyPressHandler.Handler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Event Handler ALREADY EXISTS", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> mobjOnKeyPressHandler != null -> mobjOnKeyPressHandler.Handler == null -> Add Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnKeyPressHandler.Handler += new DHTMLEventFunct(HandleKeyPress);
							mobjHTMLDoc.onkeypress = mobjOnKeyPressHandler;
							AddEventHandlerRet = true;
						}
						break;

					// Key-up, plain helper type, assigned to onkeyup.
					case genmHTMLEventType.hetKeyUp:
						if (mobjOnKeyUpHandler == null)
						{
							mobjOnKeyUpHandler = new DHTMLEventHandlerThread(mobjHTMLDoc, genmHTMLEventType.hetKeyUp, mobjDiagnostics, mobjSessionSettings);
							mobjOnKeyUpHandler.Handler += new DHTMLEvent(HandleKeyUp);
							mobjHTMLDoc.onkeyup = mobjOnKeyUpHandler;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Successfully Added Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else if (mobjOnKeyUpHandler.Handler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Event Handler ALREADY EXISTS", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> mobjOnKeyUpHandler != null -> mobjOnKeyUpHandler.Handler == null -> Add Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnKeyUpHandler.Handler += new DHTMLEvent(HandleKeyUp);
							mobjHTMLDoc.onkeyup = mobjOnKeyUpHandler;
							AddEventHandlerRet = true;
						}
						break;

					// Mouse-down, plain helper type, assigned to onmousedown.
					case genmHTMLEventType.hetMouseDown:
						if (mobjOnMouseDownHandler == null)
						{
							mobjOnMouseDownHandler = new DHTMLEventHandlerThread(mobjHTMLDoc, genmHTMLEventType.hetMouseDown, mobjDiagnostics, mobjSessionSettings);
							mobjOnMouseDownHandler.Handler += new DHTMLEvent(HandleMouseDown);
							mobjHTMLDoc.onmousedown = mobjOnMouseDownHandler;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Successfully Added Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else if (mobjOnMouseDownHandler.Handler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Event Handler ALREADY EXISTS", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> mobjOnMouseDownHandler != null -> mobjOnMouseDownHandler.Handler == null -> Add Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnMouseDownHandler.Handler += new DHTMLEvent(HandleMouseDown);
							mobjHTMLDoc.onmousedown = mobjOnMouseDownHandler;
							AddEventHandlerRet = true;
						}
						break;

					// Mouse-move, plain helper type, assigned to onmousemove. Its Handle method
					// traces coordinates on every event while tracing is on.
					case genmHTMLEventType.hetMouseMove:
						if (mobjOnMouseMoveHandler == null)
						{
							mobjOnMouseMoveHandler = new DHTMLEventHandlerThread(mobjHTMLDoc, genmHTMLEventType.hetMouseMove, mobjDiagnostics, mobjSessionSettings);
							mobjOnMouseMoveHandler.Handler += new DHTMLEvent(HandleMouseMove);
							mobjHTMLDoc.onmousemove = mobjOnMouseMoveHandler;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Successfully Added Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else if (mobjOnMouseMoveHandler.Handler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Event Handler ALREADY EXISTS", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> mobjOnMouseMoveHandler != null -> mobjOnMouseMoveHandler.Handler == null -> Add Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnMouseMoveHandler.Handler += new DHTMLEvent(HandleMouseMove);
							mobjHTMLDoc.onmousemove = mobjOnMouseMoveHandler;
							AddEventHandlerRet = true;
						}
						break;

					// Mouse-over, plain helper type, assigned to onmouseover.
					case genmHTMLEventType.hetMouseOver:
						if (mobjOnMouseOverHandler == null)
						{
							mobjOnMouseOverHandler = new DHTMLEventHandlerThread(mobjHTMLDoc, genmHTMLEventType.hetMouseOver, mobjDiagnostics, mobjSessionSettings);
							mobjOnMouseOverHandler.Handler += new DHTMLEvent(HandleMouseOver);
							mobjHTMLDoc.onmouseover = mobjOnMouseOverHandler;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Successfully Added Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else if (mobjOnMouseOverHandler.Handler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Event Handler ALREADY EXISTS", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> mobjOnMouseOverHandler != null -> mobjOnMouseOverHandler.Handler == null -> Add Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnMouseOverHandler.Handler += new DHTMLEvent(HandleMouseOver);
							mobjHTMLDoc.onmouseover = mobjOnMouseOverHandler;
							AddEventHandlerRet = true;
						}
						break;

					// Mouse-up, plain helper type, assigned to onmouseup.
					case genmHTMLEventType.hetMouseUp:
						if (mobjOnMouseUpHandler == null)
						{
							mobjOnMouseUpHandler = new DHTMLEventHandlerThread(mobjHTMLDoc, genmHTMLEventType.hetMouseUp, mobjDiagnostics, mobjSessionSettings);
							mobjOnMouseUpHandler.Handler += new DHTMLEvent(HandleMouseUp);
							mobjHTMLDoc.onmouseup = mobjOnMouseUpHandler;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Successfully Added Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else if (mobjOnMouseUpHandler.Handler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Event Handler ALREADY EXISTS", 0, 0, false, tTraceColor, true);
								}
							}
							AddEventHandlerRet = true;
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> mobjOnMouseUpHandler != null -> mobjOnMouseUpHandler.Handler == null -> Add Event Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnMouseUpHandler.Handler += new DHTMLEvent(HandleMouseUp);
							mobjHTMLDoc.onmouseup = mobjOnMouseUpHandler;
							AddEventHandlerRet = true;
						}
						break;

					// Any other genmHTMLEventType value is only traced, and the method returns
					// false, because the result was never set.
					default:
						if (mobjDiagnostics != null )
						{
							if (mobjDiagnostics.IsTraceOn )
							{
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "venmHTMLEventType=" + venmHTMLEventType.ToString() + " -> Unrecognized Event Type!", 0, 0, false, tTraceColor, true);
							}
						}
						break;

				}

				// Reached for every value handled by the switch, with the result set by the branch
				// that ran.
				return AddEventHandlerRet;
			}
			catch (Exception Ex)
			{
				// Exceptions, for example from the IHTMLDocument5 cast or a property assignment,
				// are traced and turned into the current result instead of being thrown to the
				// caller.
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
				return AddEventHandlerRet;
			}
			finally
			{
				// Runs on every exit path, including the early return when the document is null,
				// so each traced enter has a matching exit.
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 0, tTraceColor);
					}
				}
			}
		}

		/// <summary>
		/// Detaches one event type and returns true for any of the ten handled types, whether or
		/// not a handler existed. The flag is passed to the helper's WaitToFinishWork before the
		/// subscription is removed. It defaults to true, matching what Dispose always passes.
		/// </summary>
		public bool RemoveEventHandler(genmHTMLEventType venmHTMLEventType, bool blnWaitForAdditionallEventTriggersToComplete = true)
		{
			// Stays false for an unrecognised event type, and for any exception thrown before a
			// case sets it.
			bool RemoveEventHandlerRet = default;
			genmTraceLineColor tTraceColor = genmTraceLineColor.tlcAuto;
			try
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> blnWaitForAdditionallEventTriggersToComplete(" + blnWaitForAdditionallEventTriggersToComplete.ToString() + ")", 0, tTraceColor);
					}
				}

				// Each case follows the same steps. WaitToFinishWork runs first, then the Handle
				// method is unsubscribed and Handler cleared, then the helper is disposed and the
				// field nulled, and finally the document property is reset to null in its own try
				// block.
				switch (venmHTMLEventType)
				{
					case genmHTMLEventType.hetClick:
						// If no helper was ever created, only a trace line is written, and the
						// result is still true.
						if (mobjOnClickHandler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Remove Existing Handler", 0, 0, false, tTraceColor, true);
								}
							}
							// This call comes before the unsubscribe, so the helper is still wired
							// to HandleClick while it runs.
							mobjOnClickHandler.WaitToFinishWork(blnWaitForAdditionallEventTriggersToComplete);
							if (mobjOnClickHandler.Handler != null)
							{
								mobjOnClickHandler.Handler -= new DHTMLEventFunct(HandleClick);
								// Clears Handler outright after the targeted removal. Any other
								// subscribers that outside code added to this helper are dropped
								// as well.
								mobjOnClickHandler.Handler = null;
							}
							mobjOnClickHandler.Dispose();
							// With the field null, a later AddEventHandler for click builds a
							// fresh helper instead of reusing this disposed one.
							mobjOnClickHandler = null;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Set -> mobjHTMLDoc.onclick = null", 0, 0, false, tTraceColor, true);
								}
							}
							// Resetting the document property gets its own try block, so a failure
							// there is traced without skipping the result assignment below. This
							// includes a null HTMLDoc.
							try
							{
								// The helper is already disposed at this point. Clearing onclick
								// stops the document from holding on to it.
								mobjHTMLDoc.onclick = null;
							}
							catch (Exception Ex)
							{
								if (mobjDiagnostics != null )
								{
									if (mobjDiagnostics.IsTraceOn )
									{
										mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
									}
								}
							}
						}
						else
						{
							// No helper exists for this event type, so nothing is waited on or
							// reset, including the document's onclick.
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> No Handler", 0, 0, false, tTraceColor, true);
								}
							}
						}
						// Set after both branches, so removing an event that was never added still
						// reports success.
						RemoveEventHandlerRet = true;
						break;

					// Focus-in removal. The property reset goes through the IHTMLDocument5 cast
					// inside the inner try, so an unsupported interface is only traced.
					case genmHTMLEventType.hetFocusIn:
						if (mobjOnFocusInHandler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Remove Existing Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnFocusInHandler.WaitToFinishWork(blnWaitForAdditionallEventTriggersToComplete);
							if (mobjOnFocusInHandler.Handler != null)
							{
								mobjOnFocusInHandler.Handler -= new DHTMLEvent(HandleFocusIn);
								mobjOnFocusInHandler.Handler = null;
							}
							mobjOnFocusInHandler.Dispose();
							mobjOnFocusInHandler = null;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Set -> ((IHTMLDocument5)mobjHTMLDoc).onfocusin = null", 0, 0, false, tTraceColor, true);
								}
							}
							// Inner try for the IHTMLDocument5 reset. An InvalidCastException or a
							// null document ends up in the catch just below.
							try
							{
								((IHTMLDocument5)mobjHTMLDoc).onfocusin = null;
							}
							catch (Exception Ex)
							{
								if (mobjDiagnostics != null )
								{
									if (mobjDiagnostics.IsTraceOn )
									{
										mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
									}
								}
							}
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> No Handler", 0, 0, false, tTraceColor, true);
								}
							}
						}
						RemoveEventHandlerRet = true;
						break;

					// Focus-out removal, same order as focus-in, with onfocusout cleared through
					// IHTMLDocument5.
					case genmHTMLEventType.hetFocusOut:
						if (mobjOnFocusOutHandler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Remove Existing Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnFocusOutHandler.WaitToFinishWork(blnWaitForAdditionallEventTriggersToComplete);
							if (mobjOnFocusOutHandler.Handler != null)
							{
								mobjOnFocusOutHandler.Handler -= new DHTMLEvent(HandleFocusOut);
								mobjOnFocusOutHandler.Handler = null;
							}
							mobjOnFocusOutHandler.Dispose();
							mobjOnFocusOutHandler = null;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Set -> ((IHTMLDocument5)mobjHTMLDoc).onfocusout = null", 0, 0, false, tTraceColor, true);
								}
							}
							try
							{
								((IHTMLDocument5)mobjHTMLDoc).onfocusout = null;
							}
							catch (Exception Ex)
							{
								if (mobjDiagnostics != null )
								{
									if (mobjDiagnostics.IsTraceOn )
									{
										mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
									}
								}
							}
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> No Handler", 0, 0, false, tTraceColor, true);
								}
							}
						}
						RemoveEventHandlerRet = true;
						break;

					// Key-down removal, with onkeydown reset on IHTMLDocument2.
					case genmHTMLEventType.hetKeyDown:
						if (mobjOnKeyDownHandler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Remove Existing Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnKeyDownHandler.WaitToFinishWork(blnWaitForAdditionallEventTriggersToComplete);
							if (mobjOnKeyDownHandler.Handler != null)
							{
								mobjOnKeyDownHandler.Handler -= new DHTMLEvent(HandleKeyDown);
								mobjOnKeyDownHandler.Handler = null;
							}
							mobjOnKeyDownHandler.Dispose();
							mobjOnKeyDownHandler = null;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Set -> mobjHTMLDoc.onkeydown = null", 0, 0, false, tTraceColor, true);
								}
							}
							try
							{
								mobjHTMLDoc.onkeydown = null;
							}
							catch (Exception Ex)
							{
								if (mobjDiagnostics != null )
								{
									if (mobjDiagnostics.IsTraceOn )
									{
										mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
									}
								}
							}
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> No Handler", 0, 0, false, tTraceColor, true);
								}
							}
						}
						RemoveEventHandlerRet = true;
						break;

					// Key-press removal. The delegate removed must be DHTMLEventFunct, matching
					// the type that was added.
					case genmHTMLEventType.hetKeyPress:
						if (mobjOnKeyPressHandler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Remove Existing Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnKeyPressHandler.WaitToFinishWork(blnWaitForAdditionallEventTriggersToComplete);
							if (mobjOnKeyPressHandler.Handler != null)
							{
								mobjOnKeyPressHandler.Handler -= new DHTMLEventFunct(HandleKeyPress);
								mobjOnKeyPressHandler.Handler = null;
							}
							mobjOnKeyPressHandler.Dispose();
							mobjOnKeyPressHandler = null;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Set -> mobjHTMLDoc.onkeypress = null", 0, 0, false, tTraceColor, true);
								}
							}
							try
							{
								mobjHTMLDoc.onkeypress = null;
							}
							catch (Exception Ex)
							{
								if (mobjDiagnostics != null )
								{
									if (mobjDiagnostics.IsTraceOn )
									{
										mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
									}
								}
							}
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> No Handler", 0, 0, false, tTraceColor, true);
								}
							}
						}
						RemoveEventHandlerRet = true;
						break;

					// Key-up removal, with onkeyup reset afterwards.
					case genmHTMLEventType.hetKeyUp:
						if (mobjOnKeyUpHandler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Remove Existing Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnKeyUpHandler.WaitToFinishWork(blnWaitForAdditionallEventTriggersToComplete);
							if (mobjOnKeyUpHandler.Handler != null)
							{
								mobjOnKeyUpHandler.Handler -= new DHTMLEvent(HandleKeyUp);
								mobjOnKeyUpHandler.Handler = null;
							}
							mobjOnKeyUpHandler.Dispose();
							mobjOnKeyUpHandler = null;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Set -> mobjHTMLDoc.onkeyup = null", 0, 0, false, tTraceColor, true);
								}
							}
							try
							{
								mobjHTMLDoc.onkeyup = null;
							}
							catch (Exception Ex)
							{
								if (mobjDiagnostics != null )
								{
									if (mobjDiagnostics.IsTraceOn )
									{
										mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
									}
								}
							}
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> No Handler", 0, 0, false, tTraceColor, true);
								}
							}
						}
						RemoveEventHandlerRet = true;
						break;

					// Mouse-down removal, with onmousedown reset afterwards.
					case genmHTMLEventType.hetMouseDown:
						if (mobjOnMouseDownHandler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Remove Existing Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnMouseDownHandler.WaitToFinishWork(blnWaitForAdditionallEventTriggersToComplete);
							if (mobjOnMouseDownHandler.Handler != null)
							{
								mobjOnMouseDownHandler.Handler -= new DHTMLEvent(HandleMouseDown);
								mobjOnMouseDownHandler.Handler = null;
							}
							mobjOnMouseDownHandler.Dispose();
							mobjOnMouseDownHandler = null;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Set -> mobjHTMLDoc.onmousedown = null", 0, 0, false, tTraceColor, true);
								}
							}
							try
							{
								mobjHTMLDoc.onmousedown = null;
							}
							catch (Exception Ex)
							{
								if (mobjDiagnostics != null )
								{
									if (mobjDiagnostics.IsTraceOn )
									{
										mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
									}
								}
							}
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> No Handler", 0, 0, false, tTraceColor, true);
								}
							}
						}
						RemoveEventHandlerRet = true;
						break;

					// Mouse-move removal, with onmousemove reset afterwards.
					case genmHTMLEventType.hetMouseMove:
						if (mobjOnMouseMoveHandler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Remove Existing Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnMouseMoveHandler.WaitToFinishWork(blnWaitForAdditionallEventTriggersToComplete);
							if (mobjOnMouseMoveHandler.Handler != null)
							{
								mobjOnMouseMoveHandler.Handler -= new DHTMLEvent(HandleMouseMove);
								mobjOnMouseMoveHandler.Handler = null;
							}
							mobjOnMouseMoveHandler.Dispose();
							mobjOnMouseMoveHandler = null;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Set -> mobjHTMLDoc.onmousemove = null", 0, 0, false, tTraceColor, true);
								}
							}
							try
							{
								mobjHTMLDoc.onmousemove = null;
							}
							catch (Exception Ex)
							{
								if (mobjDiagnostics != null )
								{
									if (mobjDiagnostics.IsTraceOn )
									{
										mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
									}
								}
							}
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> No Handler", 0, 0, false, tTraceColor, true);
								}
							}
						}
						RemoveEventHandlerRet = true;
						break;

					// Mouse-over removal, with onmouseover reset afterwards.
					case genmHTMLEventType.hetMouseOver:
						if (mobjOnMouseOverHandler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Remove Existing Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnMouseOverHandler.WaitToFinishWork(blnWaitForAdditionallEventTriggersToComplete);
							if (mobjOnMouseOverHandler.Handler != null)
							{
								mobjOnMouseOverHandler.Handler -= new DHTMLEvent(HandleMouseOver);
								mobjOnMouseOverHandler.Handler = null;
							}
							mobjOnMouseOverHandler.Dispose();
							mobjOnMouseOverHandler = null;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Set -> mobjHTMLDoc.onmouseover = null", 0, 0, false, tTraceColor, true);
								}
							}
							try
							{
								mobjHTMLDoc.onmouseover = null;
							}
							catch (Exception Ex)
							{
								if (mobjDiagnostics != null )
								{
									if (mobjDiagnostics.IsTraceOn )
									{
										mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
									}
								}
							}
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> No Handler", 0, 0, false, tTraceColor, true);
								}
							}
						}
						RemoveEventHandlerRet = true;
						break;

					// Mouse-up removal, the last handled case, with onmouseup reset afterwards.
					case genmHTMLEventType.hetMouseUp:
						if (mobjOnMouseUpHandler != null)
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Remove Existing Handler", 0, 0, false, tTraceColor, true);
								}
							}
							mobjOnMouseUpHandler.WaitToFinishWork(blnWaitForAdditionallEventTriggersToComplete);
							if (mobjOnMouseUpHandler.Handler != null)
							{
								mobjOnMouseUpHandler.Handler -= new DHTMLEvent(HandleMouseUp);
								mobjOnMouseUpHandler.Handler = null;
							}
							mobjOnMouseUpHandler.Dispose();
							mobjOnMouseUpHandler = null;
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Set -> mobjHTMLDoc.onmouseup = null", 0, 0, false, tTraceColor, true);
								}
							}
							try
							{
								mobjHTMLDoc.onmouseup = null;
							}
							catch (Exception Ex)
							{
								if (mobjDiagnostics != null )
								{
									if (mobjDiagnostics.IsTraceOn )
									{
										mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
									}
								}
							}
						}
						else
						{
							if (mobjDiagnostics != null )
							{
								if (mobjDiagnostics.IsTraceOn )
								{
									mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), venmHTMLEventType.ToString() + " -> No Handler", 0, 0, false, tTraceColor, true);
								}
							}
						}
						RemoveEventHandlerRet = true;
						break;

					// Any other genmHTMLEventType value is traced as unrecognised, and the method
					// returns false.
					default:
						if (mobjDiagnostics != null )
						{
							if (mobjDiagnostics.IsTraceOn )
							{
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "venmHTMLEventType=" + venmHTMLEventType.ToString() + " -> Unrecognized Event Type!", 0, 0, false, tTraceColor, true);
							}
						}
						break;

				}

				// True for every handled type, independent of whether a helper existed or the
				// document property reset succeeded.
				return RemoveEventHandlerRet;
			}
			catch (Exception Ex)
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 0, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
				// An exception outside the inner try blocks, such as one from WaitToFinishWork or
				// Dispose on the helper, is traced. The method then returns the result as it
				// stood, normally false at that point.
				return RemoveEventHandlerRet;
			}
			finally
			{
				// Writes the exit trace on every path, matching the enter trace written at the top
				// with the event type and wait flag.
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 0, tTraceColor);
					}
				}
			}
		}

		#endregion
		#region Private Methods

		/// <summary>
		/// Target of the click helper's DHTMLEventFunct. It traces the event and raises OnClick. It
		/// returns true both after a normal run and after an exception, so whatever uses the return
		/// value always receives true.
		/// </summary>
		private bool HandleClick(IHTMLEventObj pEvtObj)
		{
			genmTraceLineColor tTraceColor = genmTraceLineColor.tlcAuto;
			try
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
						// Null checks on pEvtObj and srcElement apply only to the trace output.
						// The event object is passed on to OnClick unchanged, even when null.
						if (pEvtObj == null)
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj == null", 2, 0, true, genmTraceLineColor.tlcRed, true);
						}
						else
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.type = '" + pEvtObj.type + "'", 2, 0, false, tTraceColor, true);
							if (pEvtObj.srcElement == null)
							{
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.srcElement == null", 2, 0, true, genmTraceLineColor.tlcRed, true);
							}
							else
							{
								// The element is handed to AddElemTraceItem, which decides what to
								// record about it. This method only checks it for null.
								mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.srcElement:", pEvtObj.srcElement, 2, tTraceColor);
							}
						}
					}
				}

				// Raised without a null check. With no subscriber this throws, and the catch below
				// traces it and still returns true.
				OnClick(pEvtObj);
				return true;
			}
			catch (Exception Ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 2, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
				// The error path returns the same value as success, so subscriber exceptions never
				// change the result passed back.
				return true;
			}
			finally
			{
				// The finally block always traces completion and exit, including after an
				// exception from a subscriber.
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Finished Handling Event!", 2, 0, false, tTraceColor, true);
						mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
					}
				}
			}
		}

		/// <summary>
		/// Target of the focus-in helper's DHTMLEvent. It traces the event's source and
		/// from-element, then raises OnFocusIn.
		/// </summary>
		private void HandleFocusIn(IHTMLEventObj pEvtObj)
		{
			genmTraceLineColor tTraceColor = genmTraceLineColor.tlcAuto;
			try
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
						if (pEvtObj == null)
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj == null", 2, 0, true, genmTraceLineColor.tlcRed, true);
						}
						else
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.type = '" + pEvtObj.type + "'", 2, 0, false, tTraceColor, true);
							if (pEvtObj.srcElement == null)
							{
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.srcElement == null", 2, 0, true, genmTraceLineColor.tlcRed, true);
							}
							else
							{
								mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.srcElement:", pEvtObj.srcElement, 2, tTraceColor);
							}
							// A null fromElement is traced in the normal colour without the error
							// flag, unlike a null srcElement just above, which is traced in red as
							// an error.
							if (pEvtObj.fromElement == null)
							{
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.fromElement == null", 2, 0, false, tTraceColor, true);
							}
							else
							{
								mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.fromElement:", pEvtObj.fromElement, 2, tTraceColor);
							}

						}

					}
				}


				// Exceptions from subscribers, or from a missing subscriber, are caught below and
				// only traced.
				OnFocusIn(pEvtObj);
			}
			catch (Exception Ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 2, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
			}
			finally
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Finished Handling Event!", 2, 0, false, tTraceColor, true);
						mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
					}
				}
			}
		}

		/// <summary>
		/// Target of the focus-out helper. It has the same trace content as focus-in, including
		/// fromElement, and raises OnFocusOut.
		/// </summary>
		private void HandleFocusOut(IHTMLEventObj pEvtObj)
		{

			genmTraceLineColor tTraceColor = genmTraceLineColor.tlcAuto;
			try
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
						if (pEvtObj == null)
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj == null", 2, 0, true, genmTraceLineColor.tlcRed, true);
						}
						else
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.type = '" + pEvtObj.type + "'", 2, 0, false, tTraceColor, true);
							if (pEvtObj.srcElement == null)
							{
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.srcElement == null", 2, 0, true, genmTraceLineColor.tlcRed, true);
							}
							else
							{
								mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.srcElement:", pEvtObj.srcElement, 2, tTraceColor);
							}
							if (pEvtObj.fromElement == null)
							{
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.fromElement == null", 2, 0, false, tTraceColor, true);
							}
							else
							{
								mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.fromElement:", pEvtObj.fromElement, 2, tTraceColor);
							}
						}
					}
				}

				// Raised after tracing. An exception here does not reach the helper, because the
				// catch below absorbs it.
				OnFocusOut(pEvtObj);
			}
			catch (Exception Ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 2, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
			}
			finally
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Finished Handling Event!", 2, 0, false, tTraceColor, true);
						mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
					}
				}
			}
		}

		/// <summary>
		/// Target of the key-down helper. It traces the key code, the character it maps to and the
		/// modifier flags, then raises OnKeyDown.
		/// </summary>
		private void HandleKeyDown(IHTMLEventObj pEvtObj)
		{
			genmTraceLineColor tTraceColor = genmTraceLineColor.tlcAuto;
			try
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
						if (pEvtObj == null)
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj == null", 2, 0, false, tTraceColor, true);
						}
						else
						{
							// keyCode is cast straight to char for the trace, so a keyCode of 65
							// appears as Chr(65) = 'A'. Only the trace string uses this
							// conversion. The event object is passed on unchanged.
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.type = '" + pEvtObj.type + "' -> Chr(" + pEvtObj.keyCode.ToString() + ") = '" + ((char)pEvtObj.keyCode).ToString() + "'; CTL Key = " + pEvtObj.ctrlKey.ToString() + "'; ALT Key = " + pEvtObj.altKey.ToString() + "; SHIFT Key = " + pEvtObj.shiftKey.ToString(), 2, 0, false, tTraceColor, true);
						}
					}
				}

				// The null pEvtObj case above is traced without the error flag here, but OnKeyDown
				// is still raised with it.
				OnKeyDown(pEvtObj);
			}
			catch (Exception Ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 2, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
			}
			finally
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Finished Handling Event!", 2, 0, false, tTraceColor, true);
						mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
					}
				}
			}
		}

		/// <summary>
		/// Target of the key-press helper's DHTMLEventFunct. It has the same key trace as key-down,
		/// raises OnKeyPress, and returns true on every path.
		/// </summary>
		private bool HandleKeyPress(IHTMLEventObj pEvtObj)
		{
			genmTraceLineColor tTraceColor = genmTraceLineColor.tlcAuto;
			try
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
						if (pEvtObj == null)
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj == null", 2, 0, true, genmTraceLineColor.tlcRed, true);
						}
						else
						{
							// The same key-code-to-character trace as in HandleKeyDown. For
							// example, keyCode 13 is shown as Chr(13) followed by that control
							// character.
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.type = '" + pEvtObj.type + "' -> Chr(" + pEvtObj.keyCode.ToString() + ") = '" + ((char)pEvtObj.keyCode).ToString() + "'; CTL Key = " + pEvtObj.ctrlKey.ToString() + "'; ALT Key = " + pEvtObj.altKey.ToString() + "; SHIFT Key = " + pEvtObj.shiftKey.ToString(), 2, 0, false, tTraceColor, true);
						}
					}
				}

				OnKeyPress(pEvtObj);
				// Like HandleClick, success and failure both return true.
				return true;
			}
			catch (Exception Ex)
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 2, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
				return true;
			}
			finally
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Finished Handling Event!", 2, 0, false, tTraceColor, true);
						mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
					}
				}
			}
		}

		/// <summary>
		/// Target of the key-up helper. It has the same key trace as key-down and raises OnKeyUp.
		/// </summary>
		private void HandleKeyUp(IHTMLEventObj pEvtObj)
		{
			genmTraceLineColor tTraceColor = genmTraceLineColor.tlcAuto;
			try
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
						if (pEvtObj == null)
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj == null", 2, 0, false, tTraceColor, true);
						}
						else
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.type = '" + pEvtObj.type + "' -> Chr(" + pEvtObj.keyCode.ToString() + ") = '" + ((char)pEvtObj.keyCode).ToString() + "'; CTL Key = " + pEvtObj.ctrlKey.ToString() + "'; ALT Key = " + pEvtObj.altKey.ToString() + "; SHIFT Key = " + pEvtObj.shiftKey.ToString(), 2, 0, false, tTraceColor, true);
						}
					}
				}

				// Exceptions thrown by OnKeyUp subscribers are traced below and do not propagate.
				OnKeyUp(pEvtObj);
			}
			catch (Exception Ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 2, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
			}
			finally
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Finished Handling Event!", 2, 0, false, tTraceColor, true);
						mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
					}
				}
			}
		}

		/// <summary>
		/// Target of the mouse-down helper. It traces which button was pressed, then raises
		/// OnMouseDown.
		/// </summary>
		private void HandleMouseDown(IHTMLEventObj pEvtObj)
		{
			genmTraceLineColor tTraceColor = genmTraceLineColor.tlcAuto;
			try
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
						if (pEvtObj == null)
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj == null", 2, 0, true, genmTraceLineColor.tlcRed, true);
						}
						else
						{
							// The raw button value is cast to genmIHTMLEventObjButton only so the
							// enum's ToString can name it in the trace. A value with no matching
							// member prints as its number.
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.type = '" + pEvtObj.type + "' -> Button(" + ((genmIHTMLEventObjButton)pEvtObj.button).ToString() + ")", 2, 0, false, tTraceColor, true);
						}
					}
				}

				OnMouseDown(pEvtObj);
			}
			catch (Exception Ex)
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 2, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
			}
			finally
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Finished Handling Event!", 2, 0, false, tTraceColor, true);
						mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
					}
				}
			}

		}

		/// <summary>
		/// Target of the mouse-move helper. It traces screen, client and x/y coordinates plus the
		/// source element on every move while tracing is on, then raises OnMouseMove.
		/// </summary>
		private void HandleMouseMove(IHTMLEventObj pEvtObj)
		{
			genmTraceLineColor tTraceColor = genmTraceLineColor.tlcAuto;
			try
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
						if (pEvtObj == null)
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj == null", 2, 0, true, genmTraceLineColor.tlcRed, true);
						}
						else
						{
							// Writes all three coordinate pairs the event object exposes, so they
							// can be compared in one trace line.
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.type = '" + pEvtObj.type + "' -> ScreenX=" + pEvtObj.screenX + ", ScreenY=" + pEvtObj.screenY + ", clientX=" + pEvtObj.clientX + ", clientY=" + pEvtObj.clientY + ", x=" + pEvtObj.x + ", y=" + pEvtObj.y, 2, 0, false, tTraceColor, true);
							if (pEvtObj.srcElement == null)
							{
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.srcElement == null", 2, 0, true, genmTraceLineColor.tlcRed, true);
							}
							else
							{
								mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.srcElement:", pEvtObj.srcElement, 2, tTraceColor);
							}
						}
					}
				}

				// Raised on each move event. Subscriber cost adds directly to the time spent in
				// this method.
				OnMouseMove(pEvtObj);
			}
			catch (Exception Ex)
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 2, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
			}
			finally
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Finished Handling Event!", 2, 0, false, tTraceColor, true);
						mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
					}
				}
			}
		}

		/// <summary>
		/// Target of the mouse-over helper. It traces the source element and the element the
		/// pointer came from, then raises OnMouseOver.
		/// </summary>
		private void HandleMouseOver(IHTMLEventObj pEvtObj)
		{
			genmTraceLineColor tTraceColor = genmTraceLineColor.tlcAuto;
			try
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
						if (pEvtObj == null)
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj == null", 2, 0, true, genmTraceLineColor.tlcRed, true);
						}
						else
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.type = '" + pEvtObj.type + "'", 2, 0, false, tTraceColor, true);
							if (pEvtObj.srcElement == null)
							{
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.srcElement == null", 2, 0, true, genmTraceLineColor.tlcRed, true);
							}
							else
							{
								mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.srcElement:", pEvtObj.srcElement, 2, tTraceColor);
							}
							// As in the focus handlers, a null fromElement is traced as normal
							// information and not as an error.
							if (pEvtObj.fromElement == null)
							{
								mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.fromElement == null", 2, 0, false, tTraceColor, true);
							}
							else
							{
								mobjDiagnostics.AddElemTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.fromElement:", pEvtObj.fromElement, 2, tTraceColor);
							}
						}

					}
				}


				// Any exception from raising OnMouseOver is absorbed by the catch below.
				OnMouseOver(pEvtObj);
			}
			catch (Exception Ex)
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 2, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
			}
			finally
			{
				if (mobjDiagnostics != null )
				{
					if (mobjDiagnostics.IsTraceOn )
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Finished Handling Event!", 2, 0, false, tTraceColor, true);
						mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
					}
				}
			}
		}

		/// <summary>
		/// Target of the mouse-up helper. It traces the released button in the same way as
		/// HandleMouseDown, then raises OnMouseUp.
		/// </summary>
		private void HandleMouseUp(IHTMLEventObj pEvtObj)
		{
			genmTraceLineColor tTraceColor = genmTraceLineColor.tlcAuto;
			try
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceEnter(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
						if (pEvtObj == null)
						{
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj == null", 2, 0, true, genmTraceLineColor.tlcRed, true);
						}
						else
						{
							// Uses the same genmIHTMLEventObjButton cast as mouse-down, so press
							// and release lines can be matched in the trace.
							mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "pEvtObj.type = '" + pEvtObj.type + "' -> Button(" + ((genmIHTMLEventObjButton)pEvtObj.button).ToString() + ")", 2, 0, false, tTraceColor, true);
						}
					}
				}
				// Raised even when pEvtObj is null, since the null check above only affects
				// tracing.
				OnMouseUp(pEvtObj);
			}
			catch (Exception Ex)
			{
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Error: [" + Ex.ToString() + "]", 2, 0, true, genmTraceLineColor.tlcRed, true);
					}
				}
			}
			finally
			{
				// The finally block writes the completion and exit lines whether OnMouseUp
				// succeeded or threw.
				if (mobjDiagnostics != null)
				{
					if (mobjDiagnostics.IsTraceOn)
					{
						mobjDiagnostics.AddTraceItem(System.Reflection.MethodInfo.GetCurrentMethod(), "Finished Handling Event!", 2, 0, false, tTraceColor, true);
						mobjDiagnostics.AddTraceExit(System.Reflection.MethodInfo.GetCurrentMethod(), 2, tTraceColor);
					}
				}
			}
		}

		#endregion
	}
}
