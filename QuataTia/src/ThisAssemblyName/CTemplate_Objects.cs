using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

using EvlaRo;
using GalvoTra;



namespace ThisAssemblyName
{
    /// <summary>
    /// Keyed, indexed collection of CTemplate_Object items built on CGeneric_Collection; its
    /// members log errors through the diagnostics tracer instead of throwing, and return null or
    /// false on failure.
    /// </summary>
    public class CTemplate_Objects : FTCollection.CGeneric_Collection
    {
        private bool mblnDisposedValue = false;

        // mobjDiagnostics has already been defined in the inherited object "Mybase" - FTCollection.CGeneric_Collection

        public EvlaRo.CDiag Diagnostics
        { 
            set
            {
                // The setter stores the tracer in the base class's mobjDiagnostics field, so the
                // collection and its base share one tracer.
                this.mobjDiagnostics = value;
            }
            get            
            {
                return this.mobjDiagnostics;
            }
        }

        // Class Constructor
        public CTemplate_Objects() : base()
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
                    // Tracing is optional: every call to the tracer checks for null and IsTraceOn,
                    // because Diagnostics may never be set and is cleared during dispose.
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

                    //** Free State (managed objects).
                    if (blnDisposing == true)
                    {
                        this.ClearCollection(true);     // True = Dispose - true = Dispose child objects in the collection
                    }

                    if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                    {
                        this.mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod(), 0, enmTraceLineColor);
                    }

                    //** Free Unmanaged objects & Set large fields to null.
                    //We have no "Unmanaged" Resources on this local class object but we must release our class object reference to assist garbage collection
                    this.mobjDiagnostics = null;
                }

                // Free Resources' references
                this.mblnDisposedValue = true;
            }
            catch (Exception ex)
            {
                // If the clean-up above throws, mblnDisposedValue stays false and a later call
                // will try the whole clean-up again.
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
        ~CTemplate_Objects()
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


        // ***************       Public Methods Region START       ******************
        #region Public Methods Class Region

        public void ClearCollection(bool blnDisposeChildObjects)
        {
            // Tracing enter and exit in finally means the exit line is written even when clearing
            // fails part-way.
            try 
            {
                if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                {
                    this.mobjDiagnostics.AddTraceEnter(MethodBase.GetCurrentMethod());
                }                
                
                // With false, items are only dropped from the collection and never disposed; their
                // clean-up is left to the caller or the finalizer.
                if (blnDisposeChildObjects == true)
                {
                    // Removal always takes the item at position Count, so the loop relies on the
                    // base collection's positions running up to Count; each pass must shrink Count
                    // or the loop never ends.
                    while (this.Count > 0)
                    {
                        // Function RemoveByIndex() dipose  the child object and removes the item from the collection
                        this.RemoveByIndex(this.Count);
                    }
                }
                
                // Clear the Collection
                this.Clear();
            }       
            catch (Exception ex)
            {
                if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                {
                    this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                        "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.Red);
                }
            }
            finally
            {
                if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                {
                    this.mobjDiagnostics.AddTraceExit(MethodBase.GetCurrentMethod());
                }
            }
        }

        /// <summary>
        /// Returns null both when the position does not exist and when the lookup throws, so a
        /// caller cannot tell a missing item from an error.
        /// </summary>
        public CTemplate_Object Item(int intPositionIndex)
        {
            try 
            {
                if (this.ItemExists(intPositionIndex) == true)                
                {
                    return ((CTemplate_Object)(this.get_ItemByIndex(intPositionIndex)));
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                {
                    this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                        "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.Red);
                }

                return null;
            }
        }


        /// <summary>
        /// Same as Template_Object(string); returns null for an unknown key or on any error.
        /// </summary>
        public CTemplate_Object ItemByStrKey(string strKey)
        {
            try
            {
                if (this.ItemExists(strKey) == true)                
                {
                    return ((CTemplate_Object)(this.get_ItemByKey(strKey)));
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                {
                    this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                        "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.Red);
                }

                return null;
            }
        }


        public bool RemoveByIndex(int intPositionIndex)
        {
            CTemplate_Object mobjItemDIsp = null;
            // Holds the return value; it only becomes true once the item has been both disposed
            // and removed.
            bool mintChildObjectDisposed = false;

            // set the Return Value to false
            mintChildObjectDisposed = false; 
            
            try 
            { 
                // The item is fetched through the same existence check as Item(), so a position
                // that does not exist returns false with nothing removed.
                mobjItemDIsp = this.Template_Object(intPositionIndex);
                if (mobjItemDIsp != null)
                {
                    // Dispose this objects' object
                    mobjItemDIsp.Dispose();
                    mobjItemDIsp = null;

                    // Remove this item from the Collection
                    this.RemoveAt(intPositionIndex);

                    // Set the return value to true;
                    mintChildObjectDisposed = true;
                }

                return mintChildObjectDisposed;
            }
            catch (Exception ex)
            {
                if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                {
                    this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                            "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.Red);
                }

                return mintChildObjectDisposed;
            }
            finally 
            {
                mobjItemDIsp = null;
            }
        }


        // Return Data from collection
        public CTemplate_Object Template_Object(int intPositionIndex)
        {
            try
            {
                if (this.ItemExists(intPositionIndex) == true)                
                {
                    return ((CTemplate_Object)(this.get_ItemByIndex(intPositionIndex)));
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                {
                    this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                        "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.Red);
                }

                return null;
            }
        }


        // Return Data from collection
        public CTemplate_Object Template_Object(string strKey)
        {
            try
            {
                if (this.ItemExists(strKey) == true)                
                {
                    return ((CTemplate_Object)(this.get_ItemByKey(strKey)));
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                if (this.mobjDiagnostics != null && this.mobjDiagnostics.IsTraceOn == true)
                {
                    this.mobjDiagnostics.AddTraceItem(MethodBase.GetCurrentMethod(),
                        "Error: [" + ex.ToString() + "]", 5, 0, true, genmTraceLineColor.Red);
                }

                return null;
            }
        }
        #endregion
        //********************* Public Methods Region END **********************
    }

}
