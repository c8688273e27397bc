using EvlaRo;

namespace QuataTia
{
    // The trace object each worker class reads and its Diagnostics property or constructor sets.
    public partial class CShellWindowsEventHandlerThread
    {
        private CDiag mobjDiagnostics;
    }

    public partial class DHTMLEventHandlerThread
    {
        private CDiag mobjDiagnostics;
    }

    public partial class DHTMLEventHandlerFunctThread
    {
        private CDiag mobjDiagnostics;
    }
}
