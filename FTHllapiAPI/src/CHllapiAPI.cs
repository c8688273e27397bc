/*
 * Loads an HLLAPI library at run time and calls its entry points through delegates built from raw
 * function addresses. ConnectDll frees any library loaded earlier and loads the new one through
 * the CWin32APIHelper object. GetHllapiFunctionDelegates then binds 'hllapi', using an
 * int-returning signature for TANDEM and TANDEMP, and binds 'WinHLLAPI' with 'WinHLLAPIStartup',
 * running the startup call once both are found. FTHllapi repeats that lookup before each call,
 * then forwards the caller's buffers to the first delegate that is set. The module handle and the
 * delegate fields are the shared state, and FreeDll resets them.
 */
using System;
using GalvoTra;
using EvlaRo;
using FenreBex;
using System.Reflection;
using System.Runtime.InteropServices;

namespace FTHllapiAPI
{
	/// <summary>
	/// One instance holds at most one loaded library. ConnectDll must load one first: with a zero
	/// handle the lookup inside FTHllapi returns false, so FTHllapi calls nothing and returns
	/// false.
	/// </summary>
	public class CHllapiAPI
	{
		/// <summary>
		/// Signature used for both 'hllapi' and 'WinHLLAPI'. The function number, buffer length and
		/// return code go by reference so the native side can write them back, and the byte array
		/// is the data buffer. There is no return value, so results come back only through those
		/// parameters.
		/// </summary>
		private delegate void hllapiDelegate(
			ref uint intHllapiFunctNumber, 
			byte[] aryByteData, 
			ref uint intArraySize, 
			ref uint intReturnCode
		);

		/// <summary>
		/// Same parameters as hllapiDelegate, but the native function also returns an int. FTHllapi
		/// passes that int back to its caller as intTandemReturn.
		/// </summary>
		private delegate int hllapiTandemDelegate(
			ref uint intHllapiFunctNumber, 
			byte[] aryByteData, 
			ref uint intArraySize, 
			ref uint intReturnCode
		);

		/// <summary>
		/// Takes the requested version as a 16-bit value and a byte buffer. The uint result counts
		/// as success only when it is 0 after CorrectReturnCode has adjusted it.
		/// </summary>
		private delegate UInt32 WinHLLAPIStartupDelegate(
			Int16 uintVersionRequired, 
			byte[] aryByteData
		);

		// Used for Error Reporting to Text File and/or Screen
		private CDiag mobjDiagnostics;

		// Reference to FenreBex Object -> Used to get Entry Point into HLLAPI DLL File

		private CWin32APIHelper mobjFenreBex; 

		// Module Handle to HLLAPI DLL File
		private IntPtr mintptrModuleHandle;

		// Function Delegate to Address of 'hllapi()' Entry Point in HLLAPI API File
		private hllapiDelegate mfunctHllapiDelegate;

		/// <summary>
		/// Set only when the lookup runs for TANDEM or TANDEMP. In that case mfunctHllapiDelegate
		/// is not assigned by the same lookup, so the two are bound from the same 'hllapi' address
		/// under different signatures.
		/// </summary>
		private hllapiTandemDelegate mfunctTandemHllapiDelegate;

		// Function Delegate to Address of 'WinHLLAPI()' Entry Point in HLLAPI API File
		private hllapiDelegate mfunctWinHllapiDelegate;

		// Function Delegate to Address of 'WinHLLAPIStartup()' Entry Point in HLLAPI API File
		private WinHLLAPIStartupDelegate mfunctWinHllapiStartupDelegate;

		/// <summary>
		/// ConnectDll assigns this before it tries the load, so it holds the last requested path
		/// even when that load failed.
		/// </summary>
		private string mstrFullDllFilePath;

		/// <summary>
		/// The setter passes the same CDiag to the helper object, so both objects trace to one
		/// target.
		/// </summary>
		public CDiag Diagnostics
		{
			get
			{
				return this.mobjDiagnostics;
			}
			set
			{
				this.mobjDiagnostics = value;
				// The helper reference is null only after the finalizer has run, so this check
				// stops the setter from failing at that point.
				if (this.mobjFenreBex != null)
					this.mobjFenreBex.Diagnostics = value;
			}
		}

		/// <summary>
		/// True only when a library handle exists and at least one callable route is bound:
		/// 'hllapi', or 'WinHLLAPI' together with its startup delegate, or the Tandem delegate. A
		/// 'WinHLLAPI' delegate without the startup delegate reports false.
		/// </summary>
		public bool DllIsConnected
		{
			get
			{
				bool ConnectDll = false;
				if (this.mintptrModuleHandle != IntPtr.Zero)
				{
					if (this.mfunctHllapiDelegate != null)
					{
						// The startup delegate field is assigned before WinHLLAPIStartup runs, so
						// this branch can return true even when that call gave a nonzero code.
						if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
							this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mfunctHllapiDelegate != null -> Return True", 1);
						ConnectDll = true;
					}
					else if ((this.mfunctWinHllapiDelegate != null) && (this.mfunctWinHllapiStartupDelegate != null))
					{
						if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
							this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "(mfunctWinHllapiDelegate != null) && (mfunctWinHllapiStartupDelegate != null) -> Return True", 1);
						ConnectDll = true;
					}
					else if (this.mfunctTandemHllapiDelegate != null)
					{
						if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
							this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "(mfunctTandemHllapiDelegate != null) -> Return True", 1);
						ConnectDll = true;
					}
					else 
					{
						if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
							this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "(mfunctHllapiDelegate == null) && (mfunctWinHllapiDelegate == null) -> Return False", 1);
					}
				}
				else
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mintptrModuleHandle = IntPtr.Zero -> Return False", 1);
				}
				return ConnectDll;
			}
		}

		/// <summary>
		/// Read-only. Only ConnectDll changes it.
		/// </summary>
		public String FullDllFilePath
		{
			get
			{
				return this.mstrFullDllFilePath;
			}
		}


		//
		// Constructor for CHllapiAPI Object
		//

		public CHllapiAPI()
		{
			// The helper is created here and kept for the object's lifetime. The handle stays zero
			// until ConnectDll loads a library, and the Tandem delegate field starts at its
			// default null.
			this.mobjFenreBex = new CWin32APIHelper();
			this.mintptrModuleHandle = IntPtr.Zero;
			this.mfunctHllapiDelegate = null;
			this.mfunctWinHllapiDelegate = null;
			this.mfunctWinHllapiStartupDelegate = null;
		}

		//
		// Destructor for CHllapiAPI Object
		//

		~CHllapiAPI()
		{
			// The finalizer only drops references and zeroes the handle field. Releasing the
			// library through the helper happens only in FreeDll.
			if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
				this.mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Lavender);

			this.mintptrModuleHandle = IntPtr.Zero;
			this.mfunctHllapiDelegate = null;
			this.mfunctWinHllapiDelegate = null;
			this.mfunctWinHllapiStartupDelegate = null;
			this.mobjFenreBex = null;

			if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
				this.mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, genmTraceLineColor.Lavender);
			// Diagnostics are cleared last so the exit trace above can still be written.
			this.mobjDiagnostics = null;
		}


		//
		// Entry point into HLLAPI API - 
		// This method does the dynamic load of the given HLLAPI DLL and 
		// gets all HLLAPI API entry points
		//

		public bool ConnectDll(
			String strFullDLLFilePath,
			genmEmulatorType venmEmulatorType
		)
		{ 
			// Starts as false, so any exception caught below reports failure unless the lookup had
			// already returned true.
			bool ConnectDll = false;

			try
			{
				// The path is stored before any other step, which keeps FullDllFilePath valid even
				// if the load throws.
				this.mstrFullDllFilePath = strFullDLLFilePath;

				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
					this.mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 4);

				// Free the Current Dll if one is loaded
				this.FreeDll();

				// FreeDll has already run, so if this load fails the object is left with a zero
				// handle and no delegates, and DllIsConnected returns false.
				this.mintptrModuleHandle = mobjFenreBex.LoadWin32Library(strFullDLLFilePath);

				if (this.mintptrModuleHandle == IntPtr.Zero)
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to LoadLibraryEx(" + strFullDLLFilePath + ") FAILED!", 4, 0, true, genmTraceLineColor.Red);
					// Returning from inside the try still runs the finally block, so the trace
					// shows the false result and the exit.
					return false;
				}
				else
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to LoadLibraryEx(" + strFullDLLFilePath + ") SUCCEEDED -> mintptrModuleHandle = " + this.mintptrModuleHandle.ToString(), 4);
				}

				// Get Address to 'hllapi()' and 'WinHLLAPIStartup()' Functions in HLLAPI API

				ConnectDll = GetHllapiFunctionDelegates(this.mintptrModuleHandle, venmEmulatorType);

				// The Dll stays loaded even if Function Pointers could not be retrieved
				return ConnectDll;
			}
			catch (System.Exception oError)
			{
				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
					this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + oError.ToString() + "]", 4, 0, true, genmTraceLineColor.Red);
				return ConnectDll;
			}
			finally
			{
				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
				{
					this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Return -> " + ConnectDll.ToString(), 4);
					this.mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 4);
				}
			}

		}

		//
		// This procedure corrects the return code that was returned by the WinHLLAPIStartup function
		// Some emulators return a not supported return code of 9 - This function corrects the return code
		//
		private void CorrectReturnCode(
			genmEmulatorType venmEmulatorType,
			ref uint uintResponseCode
		)
		{
			// Changes only a code of 9, and only for HOLLOW or HOLLOWSP. For example, 9 from
			// HOLLOW becomes 0, so startup counts as a success; 9 from any other type stays 9 and
			// fails. Every other code passes through unchanged.
			try
			{
				uint uintOrigResponseCode = uintResponseCode;
				if (venmEmulatorType == genmEmulatorType.HOLLOW || venmEmulatorType == genmEmulatorType.HOLLOWSP)
				{
					if (uintResponseCode == 9)
						uintResponseCode = 0;
				}

				// A trace line is written only when the code actually changed, so an unchanged
				// code leaves no entry.
				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn && uintResponseCode != uintOrigResponseCode)
					this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Return Code correction made -> (uintOrigResponseCode=" + uintOrigResponseCode + ")(uintResponseCode=" + uintResponseCode + ")", 0, 0, false, genmTraceLineColor.Green);
			
			}
			catch (System.Exception oError)
			{
				// Exceptions are traced and then swallowed, so the caller keeps whatever value the
				// reference parameter held.
				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
					this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + oError.ToString() + "]", 0, 0, true, genmTraceLineColor.Red);
			}
			return;
		}

		//
		// This procedure retrieves the following HLLAPI functions from the loaded DLL file:
		//
		//          'hllapi()'
		//          'WinHLLAPI()'
		//          'WinHLLAPIStartup()'
		//

		private bool GetHllapiFunctionDelegates(IntPtr intptrModuleHandle, genmEmulatorType venmEmulatorType)
		{
			// Both lookups below always run, whether or not the first one succeeds. The result is
			// true if 'hllapi' binds, or if 'WinHLLAPI' and 'WinHLLAPIStartup' bind and startup
			// then returns 0. The delegate fields are only assigned here, never cleared, so a
			// failed lookup keeps any delegate stored earlier; clearing is FreeDll's job.
			IntPtr intptrHllapiFunction = IntPtr.Zero;
			IntPtr intptrWinHllapiStartupFunction = IntPtr.Zero;

			// Starts as false, and each successful branch below raises it to true. Nothing in this
			// method lowers it again, so a later failure cannot undo an earlier success.
			bool GetHllapiFunctionDelegates = false;

			try
			{
				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
					this.mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 4);

				// With no library loaded, the method returns before touching any delegate field.
				if (intptrModuleHandle == IntPtr.Zero)
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Module Handle is INVALID -> (intptrModuleHandle == IntPtr.Zero) -> Return FALSE.", 4);

					return false;
				}

				// Call 'GetProcAddress()' of the DLL to Get Address of API 'hllapi' Function

				intptrHllapiFunction = this.mobjFenreBex.GetFunctionAddress(intptrModuleHandle, "hllapi");
				// A zero address means the library does not export 'hllapi'. The WinHLLAPI lookup
				// below still runs in that case.
				if (intptrHllapiFunction != IntPtr.Zero)
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetFunctionAddress(" + intptrModuleHandle.ToString() + ", 'hllapi') SUCCEEDED -> intptrHllapiFunction = " + intptrHllapiFunction.ToString(), 4);

					// Get Function Delegate to Entry Point to API 'hllapi' Function
					
					if (venmEmulatorType == genmEmulatorType.TANDEM || venmEmulatorType == genmEmulatorType.TANDEMP)
					{
						// TANDEM and TANDEMP bind the same 'hllapi' address with the int-returning
						// signature, so FTHllapi can capture that extra result.
						this.mfunctTandemHllapiDelegate = (hllapiTandemDelegate)Marshal.GetDelegateForFunctionPointer(intptrHllapiFunction, typeof(hllapiTandemDelegate));
					
						if (this.mfunctTandemHllapiDelegate != null)
						{
							if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
								this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetDelegateForFunctionPointer(" + intptrHllapiFunction.ToString() + ") for CAIL 'hllapi()' funct SUCCEEDED!", 4);

							GetHllapiFunctionDelegates = true;
						}
						else
						{
							if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
								this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetDelegateForFunctionPointer(" + intptrHllapiFunction.ToString() + ") for CAIL 'hllapi()' funct FAILED!", 4, 0, true, genmTraceLineColor.Red);
						}
					}
					else
					{
						// Every other emulator type binds 'hllapi' with the void signature.
						this.mfunctHllapiDelegate = (hllapiDelegate)Marshal.GetDelegateForFunctionPointer(intptrHllapiFunction, typeof(hllapiDelegate));
						if (this.mfunctHllapiDelegate != null)
						{
							if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
								this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetDelegateForFunctionPointer(" + intptrHllapiFunction.ToString() + ") for 'hllapi()' funct SUCCEEDED!", 4);

							GetHllapiFunctionDelegates = true;
						}
						else
						{
							if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
								this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetDelegateForFunctionPointer(" + intptrHllapiFunction.ToString() + ") for 'hllapi()' funct FAILED!", 4, 0, true, genmTraceLineColor.Red);
						}
					}
				}
				else
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetFunctionAddress(" + intptrModuleHandle.ToString() + ", 'hllapi') FAILED -> intptrHllapiFunction = IntPtr.Zero", 4);
				}
				
				// Call 'GetProcAddress()' of the DLL to Get Address of API 'WinHLLAPI' Function

				intptrHllapiFunction = this.mobjFenreBex.GetFunctionAddress(intptrModuleHandle, "WinHLLAPI");
				// The same local variable now holds the 'WinHLLAPI' address. The earlier 'hllapi'
				// address is no longer needed after its delegate was built.
				if (intptrHllapiFunction != IntPtr.Zero)
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetFunctionAddress(" + intptrModuleHandle.ToString() + ", 'WinHLLAPI') SUCCEEDED -> intptrHllapiFunction = " + intptrHllapiFunction.ToString(), 4);

					// Get Function Delegate to Entry Point to API 'WinHLLAPI' Function

					this.mfunctWinHllapiDelegate = (hllapiDelegate)Marshal.GetDelegateForFunctionPointer(intptrHllapiFunction, typeof(hllapiDelegate));
					if (this.mfunctWinHllapiDelegate != null)
					{
						if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
							this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetDelegateForFunctionPointer(" + intptrHllapiFunction.ToString() + ") for 'WinHLLAPI()' funct SUCCEEDED!", 4);

						// Call 'GetProcAddress()' of the DLL to Get Address of API 'WinHLLAPIStartup' Function
	
						intptrWinHllapiStartupFunction = this.mobjFenreBex.GetFunctionAddress(intptrModuleHandle, "WinHLLAPIStartup");
						// The startup lookup happens only after the 'WinHLLAPI' delegate exists,
						// because this route needs both entry points together.
						if (intptrWinHllapiStartupFunction != IntPtr.Zero)
						{
							if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
								this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetFunctionAddress(" + intptrModuleHandle.ToString() + ", 'WinHLLAPIStartup') SUCCEEDED -> intptrWinHllapiStartupFunction = " + intptrWinHllapiStartupFunction.ToString(), 4);

							// Get Function Delegate to Entry Point to API 'WinHLLAPIStartup' Function

							this.mfunctWinHllapiStartupDelegate = (WinHLLAPIStartupDelegate)Marshal.GetDelegateForFunctionPointer(intptrWinHllapiStartupFunction, typeof(WinHLLAPIStartupDelegate));
							// The delegate is stored in the field before the call below, so it
							// stays set even if startup then fails.
							if (this.mfunctWinHllapiStartupDelegate != null)
							{
								if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
									this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetDelegateForFunctionPointer(" + intptrWinHllapiStartupFunction.ToString() + ") for 'WinHLLAPIStartup()' funct SUCCEEDED!", 4);

								// Call 'WinHLLAPIStartup()'

								Int16 intDLLVersionRequired ;
								byte[] aryByteData;
								uint uintStartupResult = 0;
								// Asks for version 1 and passes a 130-byte buffer. The buffer is a
								// local and is dropped after the call, so nothing the library
								// writes into it is read.
								intDLLVersionRequired = (Int16)1;
								aryByteData = new byte[130];

								// This runs on every call to this method, and FTHllapi calls this
								// method on each request, so startup runs again before each
								// 'WinHLLAPI' use.
								uintStartupResult = this.mfunctWinHllapiStartupDelegate(intDLLVersionRequired, aryByteData);
								// The code is adjusted before the zero test, so a 9 from HOLLOW or
								// HOLLOWSP counts as success here.
								this.CorrectReturnCode(venmEmulatorType, ref uintStartupResult);
								if (uintStartupResult == 0)
								{
									if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
										this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to mfunctWinHllapiStartupDelegate() for 'WinHLLAPIStartup()' funct SUCCEEDED!", 4);

									GetHllapiFunctionDelegates = true;
								}
								else
								{
									if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
										this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to mfunctWinHllapiStartupDelegate() for 'WinHLLAPIStartup()' funct FAILED -> (uintStartupResult=" + uintStartupResult.ToString() + ")", 4, 0, true, genmTraceLineColor.Red);
								}
							}
							else
							{
								if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
									this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetDelegateForFunctionPointer(" + intptrHllapiFunction.ToString() + ") for 'WinHLLAPI()' funct FAILED!", 4, 0, true, genmTraceLineColor.Red);
							}
						}
						else
						{
							if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
								this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetFunctionAddress(" + intptrModuleHandle.ToString() + ", 'WinHLLAPIStartup') FAILED -> intptrWinHllapiStartupFunction = IntPtr.Zero", 4);

						}
					}
					else
					{
						if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
							this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetDelegateForFunctionPointer(" + intptrHllapiFunction.ToString() + ") for 'WinHLLAPI()' funct FAILED!", 4, 0, true, genmTraceLineColor.Red);
					}
				}
				else
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Call to GetFunctionAddress(" + intptrModuleHandle.ToString() + ", 'WinHLLAPI') FAILED -> intptrHllapiFunction = IntPtr.Zero", 4);
				}

				return GetHllapiFunctionDelegates;
			}
			catch (System.Exception oError)
			{
				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
					this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + oError.ToString() + "]", 4, 0, true, genmTraceLineColor.Red);
				// The result is returned as it stood when the exception happened, so a route bound
				// before the failure can still report true.
				return GetHllapiFunctionDelegates;
			}
			finally
			{
				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
				{
					this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Return -> " + GetHllapiFunctionDelegates.ToString(), 4);
					this.mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 4);
				}
			}
		}


		//
		// This function frees the loaded HLLAPI DLL
		//

		public bool FreeDll()
		{
			// Returns true when nothing was loaded. Otherwise it returns whatever FreeWin32Library
			// reports.
			bool FreeDll = false;

			try
			{
				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
				{
					this.mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 4);
					this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "mintptrModuleHandle = " + this.mintptrModuleHandle.ToString(), 4);
				}

				if (this.mintptrModuleHandle == IntPtr.Zero)
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Dll is NOT Loaded -> Return Success", 4);

					FreeDll = true;
				}
				else
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Dll IS LOADED -> Free the Dll", 4);

					// The handle field is reset after release, so DllIsConnected checks and later
					// FreeDll calls see nothing loaded.
					FreeDll = this.mobjFenreBex.FreeWin32Library(this.mintptrModuleHandle);
					// The handle is zeroed whatever FreeWin32Library returned, so a failed release
					// still leaves this object treating the library as unloaded.
					this.mintptrModuleHandle = IntPtr.Zero;
				}

				// cleanup delegates 

				if (this.mfunctHllapiDelegate != null)
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "(hllapi) Function pointer (mfunctHllapiDelegate) is SOMETHING.", 4);
					// All delegate fields are cleared even when no library was loaded. This gives
					// ConnectDll a clean slate before it loads a new library.
					this.mfunctHllapiDelegate = null;
				}
				else
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "(hllapi) Function pointer (mfunctHllapiDelegate) is already Nothing.", 4);
				}

				if (this.mfunctWinHllapiDelegate != null)
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "(WinHLLAPI) Function pointer (mfunctWinHllapiDelegate) is SOMETHING.", 4);

					this.mfunctWinHllapiDelegate = null;
				}
				else
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "(WinHLLAPI) Function pointer (mfunctWinHllapiDelegate) is already Nothing.", 4);
				}

				if (this.mfunctWinHllapiStartupDelegate != null)
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "(WinHLLAPIStartup) Function pointer (mfunctWinHllapiStartupDelegate) is SOMETHING.", 4);
					
						this.mfunctWinHllapiStartupDelegate = null;
				}
				else
				{
					if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "(WinHLLAPIStartup) Function pointer (mfunctWinHllapiStartupDelegate) is already Nothing.", 4);
				}

				// The Tandem delegate is cleared without a trace line, unlike the three fields
				// above it.
				this.mfunctTandemHllapiDelegate = null;

				return FreeDll;
			}
			catch (System.Exception oError)
			{
				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
					this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + oError.ToString() + "]", 4, 0, true, genmTraceLineColor.Red);
				// FreeDll holds its value from before the exception, so a throw in the cleanup
				// steps after the release can still report true.
				return FreeDll;
			}
			finally
			{
				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
				{
					this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Return -> " + FreeDll.ToString(), 4);
					this.mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 4);
				}
			}
		}


		//
		// This function does the 'hllapi()' call and returns the response
		//

		public bool FTHllapi(
			ref uint uintHllapiFunctNumber, 
			byte[] aryByteData, 
			ref uint uintArraySize, 
			ref uint uintReturnCode,
			GalvoTra.genmEmulatorType venmEmulatorType, 
			ref int intTandemReturn
		)
		{

			// True means a native function was invoked, not that the HLLAPI request succeeded. The
			// request's own outcome comes back in uintReturnCode, or in intTandemReturn for
			// Tandem.
			bool FTHllapi = false;
			
			try
			{
				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
					this.mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 4, genmTraceLineColor.Orange);

				// The lookup is repeated on each call, which re-runs WinHLLAPIStartup when that
				// route is present. If the lookup returns false, no native function is called and
				// the method returns false.
				if (this.GetHllapiFunctionDelegates(this.mintptrModuleHandle, venmEmulatorType))
				{
					// Order of preference is 'hllapi', then 'WinHLLAPI', then Tandem. After
					// FreeDll and ConnectDll, a Tandem lookup leaves the first two unset unless
					// the library exports 'WinHLLAPI', and then 'WinHLLAPI' is the one called.
					if (this.mintptrModuleHandle != IntPtr.Zero && this.mfunctHllapiDelegate != null)
					{
						this.mfunctHllapiDelegate(ref uintHllapiFunctNumber, aryByteData, ref uintArraySize, ref uintReturnCode);
						if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
							this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Aft Call to HLLAPI(), uintReturnCode -> " + uintReturnCode.ToString(), 4, 0, false, genmTraceLineColor.Orange);
						
						FTHllapi = true;
					}
					else if (this.mintptrModuleHandle != IntPtr.Zero && this.mfunctWinHllapiDelegate != null)
					{
						this.mfunctWinHllapiDelegate(ref uintHllapiFunctNumber, aryByteData, ref uintArraySize, ref uintReturnCode); 
						if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
							this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Aft Call to WinHLLAPI(), uintReturnCode -> " + uintReturnCode.ToString(), 4, 0, false, genmTraceLineColor.Orange);

						FTHllapi = true;
					}
					else if (this.mintptrModuleHandle != IntPtr.Zero && this.mfunctTandemHllapiDelegate != null)
					{
						// intTandemReturn is written only on this route. On the other routes it
						// keeps whatever value the caller passed in.
						intTandemReturn = this.mfunctTandemHllapiDelegate(ref uintHllapiFunctNumber, aryByteData, ref uintArraySize, ref uintReturnCode); 
						if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
							this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Aft Call to Tandem HLLAPI(), intTandemReturn -> " + intTandemReturn.ToString(), 4, 0, false, genmTraceLineColor.Orange);

						FTHllapi = true;
					}
					else 
					{
						if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
						{
							if (this.mintptrModuleHandle == IntPtr.Zero)
								this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Dll is NOT Loaded! -> mintptrModuleHandle = IntPtr.Zero", 4, 0, true, genmTraceLineColor.Red);
							else if (this.mfunctHllapiDelegate == null)
								this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "NULL value for Function Delegate (mfunctHllapiDelegate) that Points to the 'hllapi()' Function -> FAILED to call 'hllapi()' function", 4, 0, true, genmTraceLineColor.Red);
							else if (this.mfunctWinHllapiDelegate == null)
								this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "NULL value for Function Delegate (mfunctWinHllapiDelegate) that Points to the 'WinHLLAPI()' Function -> FAILED to call 'WinHLLAPI()' function", 4, 0, true, genmTraceLineColor.Red);
						}
					}
				}

				return FTHllapi;
			}
			catch (System.Exception oError)
			{
				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
					this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), " -> Error: [" + oError.ToString() + "]", 4, 0, true, genmTraceLineColor.Red);
				// An exception from a native call is traced and turned into a false result. Any
				// values already written back through the reference parameters are left as they
				// are.
				return FTHllapi;
			}
			finally
			{
				if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn)
				{
					this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "Return -> " + FTHllapi.ToString(), 4, 0, false, genmTraceLineColor.Orange);
					this.mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 4, genmTraceLineColor.Orange);
				}
			}
		}
	}
}
