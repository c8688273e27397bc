namespace ThisAssemblyName
{
    public partial class CTemplate_Object
    {
        // The tracer behind the Diagnostics property.
        private EvlaRo.CDiag mobjDiagnostics;
    }
}
