using System.IO;
using System.Text;
using FTHllapiAPI;
using GalvoTra;
using Xunit;

namespace FenreBex.Tests
{
    /// <summary>
    /// An emulator's HLLAPI DLL is loaded by name through FenreBex (LoadLibraryEx / GetProcAddress)
    /// and called through the 'hllapi' entry point; here the DLL is the presentation-space stand-in.
    /// </summary>
    public class CHllapiAPITests
    {
        [Fact]
        public void ConnectDll_EmulatorDllName_ConnectsPresentationSpaceA()
        {
            var objApi = new CHllapiAPI();

            Assert.True(objApi.ConnectDll(Path.Combine(Path.GetTempPath(), "ehlapi32.dll"), genmEmulatorType.genmEmulatorType_Rumba3270));
            Assert.True(objApi.DllIsConnected);

            uint uintFunction = 1, uintLength = 1, uintReturnCode = 99;
            int intTandemReturn = 0;
            Assert.True(objApi.FTHllapi(ref uintFunction, Encoding.ASCII.GetBytes("A"), ref uintLength, ref uintReturnCode, genmEmulatorType.genmEmulatorType_Rumba3270, ref intTandemReturn));
            Assert.Equal(0u, uintReturnCode);

            Assert.True(objApi.FreeDll());
        }

        [Fact]
        public void ConnectDll_NoSuchLibrary_ReturnsFalse()
        {
            var objApi = new CHllapiAPI();

            Assert.False(objApi.ConnectDll(Path.Combine(Path.GetTempPath(), "noemulator32.dll"), genmEmulatorType.genmEmulatorType_Rumba3270));
            Assert.False(objApi.DllIsConnected);
        }
    }
}
