Option Explicit On

Namespace Global.FOXClientLicense

    ''' <summary>Names of the licence files the program looks for in the licence folder.</summary>
    Public Module modLicense

        ''' <summary>The licence file in the licence server path (Workstation.LicenseSvrPath).</summary>
        Public Const gstrLICENSE_FILE_NAME As String = "FTSuite.lf"

        ''' <summary>The semaphore file of the concurrent-use licences, beside the licence file.</summary>
        Public Const gstrSEMAPHORE_FILE_NAME As String = "FTESxx.net"

    End Module

End Namespace
