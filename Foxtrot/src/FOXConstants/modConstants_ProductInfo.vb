Option Explicit On

Namespace Global.FOXConstants

    ''' <summary>The product's names as the program shows them.</summary>
    Public Module modConstants_ProductInfo

        ''' <summary>The product name; the main form sets it at start, before its title is built.</summary>
        Public gstrPRODUCT_NAME_FOXTROT As String = "Foxtrot RPA"

    End Module

End Namespace
