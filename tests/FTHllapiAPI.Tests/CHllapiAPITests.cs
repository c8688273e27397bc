using System.IO;
using System.Text;
using FTHllapiAPI;
using GalvoTra;
using Xunit;

namespace FTHllapiAPI.Tests
{
    /// <summary>
    /// An emulator's HLLAPI DLL is loaded by name through FenreBex (LoadLibraryEx / GetProcAddress)
    /// and called through the 'hllapi' entry point; here the DLL is the presentation-space stand-in.
    /// </summary>
    public class CHllapiAPITests
    {
        /// <summary>Tandem emulators bind the same export to their own delegate; FreeDll leaves neither connected.</summary>
        [Theory]
        [InlineData(genmEmulatorType.genmEmulatorType_Rumba3270)]
        [InlineData(genmEmulatorType.TANDEM)]
        public void ConnectDll_EmulatorDllName_ConnectsPresentationSpaceA(genmEmulatorType venmEmulatorType)
        {
            var objApi = new CHllapiAPI();

            Assert.True(objApi.ConnectDll(Path.Combine(Path.GetTempPath(), "ehlapi32.dll"), venmEmulatorType));
            Assert.True(objApi.DllIsConnected);

            uint uintFunction = 1, uintLength = 1, uintReturnCode = 99;
            int intTandemReturn = 0;
            Assert.True(objApi.FTHllapi(ref uintFunction, Encoding.ASCII.GetBytes("A"), ref uintLength, ref uintReturnCode, venmEmulatorType, ref intTandemReturn));
            Assert.Equal(0u, uintReturnCode);

            Assert.True(objApi.FreeDll());
            Assert.False(objApi.DllIsConnected);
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
