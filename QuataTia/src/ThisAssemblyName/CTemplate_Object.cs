using System;
using System.Reflection;
using System.Windows.Forms;

using EvlaRo;
using GalvoTra;



namespace ThisAssemblyName
{
    public partial class CTemplate_Object : IDisposable
    {
        /// <summary>
        /// Guards Dispose(bool) so the clean-up runs at most once per object, whether it comes from
        /// Dispose() or from the finalizer.
        /// </summary>
        private bool mblnDisposedValue = false;

        /// <summary>
        /// Optional tracer; every trace call checks it for null, so leaving it unset only turns
        /// tracing off.
        /// </summary>
        public EvlaRo.CDiag Diagnostics
        {
            set
            {
                this.mobjDiagnostics = value;
            }
            get            
            {
                return this.mobjDiagnostics;
            }
        }


        // Class Constructor
        public CTemplate_Object()
        {
        }

        // ***************       Dispose() methods Region START       ******************
        #region Dispose() methods Class Region

        // References Articles:
        /* "Implementing a Dispose Method"
            URL: https://docs.microsoft.com/en-us/dotnet/standard/garbage-collection/implementing-dispose?redirectedfrom=MSDN */

            /*      https://www.codemag.com/Article/0411041/Implementing-IDisposable-in-VB.NET-Part-II       */
            /*      https://codereview.stackexchange.com/questions/225452/is-this-dispose-method-correct       */

            /* "Finalize and Dispose - Destructors and Implementing IDisposable"
                URL:  https://www.codeguru.com/columns/language/finalize-and-dispose-destructors-and-implementing-idisposable.html */

            /* "IDisposable Objects"
             URL:  https://www.codeguru.com/columns/language/idisposable-objects.html */

        /// <summary>
        /// Virtual Dispose Method initially designed to overcome GC Finalize() problems
        /// </summary>
        /// <param name="blnDisposing"> True if called Programmatically (i.e. wants explicit Release of Resources), 
        /// False if called by Garbage Collection's Finalize() method
        /// </param>
        protected virtual void Dispose(bool blnDisposing)
        {
            genmTraceLineColor enmTraceLineColor = genmTraceLineColor.Black;    // 15-09-2022:  Use default of Black for "normal" verbose types

            try
            {
                // Dispose if not Disposed
                if (this.mblnDisposedValue == false)
                {
                    if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                    {
                        this.mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod(), 0, enmTraceLineColor);

                        if (blnDisposing == true)
                        {
                            this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnDisposing = True -> Explicitly called programmatically", 0, 0, false, enmTraceLineColor);
                        }
                        else
                        {
                            this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), "blnDisposing = False -> Called by Garbage Collection via Finalize() method", 0, 0, false, enmTraceLineColor);
                        }
                    }

                    // The exit trace must come before the reference is released below, otherwise
                    // it would be skipped by the null check.
                    if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                    {
                        this.mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, enmTraceLineColor);
                    }

                    //** Free Unmanaged objects & Set large fields to null.
                    //We have no "Unmanaged" Resources on "this" class object, BUT we must release our local diagnostics class object reference to assist garbage collection
                    this.mobjDiagnostics = null;
                }

                // Free Resources' references
                this.mblnDisposedValue = true;
            }
            catch (Exception ex)
            {
                // If an error occurs before the tracer is released, it is still available here for
                // the error line; mblnDisposedValue then stays false.
                if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                {
                    this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                        "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.Red);
                }
            }
        }


        /// <summary>
        /// Implements the disposable pattern. The Dispose will NOT
        /// be automatically called by the Garbage Collection (GC).
        /// </summary>
        /// <remarks></remarks>
        /// Explicit class clean-up - i.e. Programatically
        public void Dispose()
        {
            try
            {
                // Call the Overloaded Dispose method with in-line passed parameters
                //  This public Dispose Method calls Protected Overloaded Dispose(blnDisposing) with blnDisposing = True
                this.Dispose(true);

                // Simply states:  Do not call Finalize anymore after we have already cleaned up or 
                //  released the resources!
                GC.SuppressFinalize(this);
            }
            catch (Exception ex)
            {
                if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                {
                    this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(), 
                        "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.Red);
                }
            }
        }


        // Volatile method called by Garbage Collection when the object goes out of scope.
        // Replaces Dispose(blnDisposing) with In-line parameter value depack
        /// <summary>
        /// Finalize called by the Garbage Collection method when this object goes out of scope
        /// The example below uses a destructor. Destructors in C# are technically the "Finalize" method.
        /// </summary>
        /// <remarks>
        /// YOU DON'T NEED TO IMPLEMENT FINALIZE if you are Calling Dispose explicitly.
        /// </remarks>
        ~CTemplate_Object()
        {
            try
            {
                // Call the Overloaded Dispose method with in-line parameters
                this.Dispose(false);
            }
            catch (Exception ex)
            {
                if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                {
                    this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                        "Error: [" + ex.ToString() + "]", 0, 0, true, genmTraceLineColor.Red);
                }
            }
        }
        #endregion
        // ***************       Dispose() methods Region END       ******************   
    }
}
