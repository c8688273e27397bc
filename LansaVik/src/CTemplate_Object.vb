Option Strict On
Option Explicit On

Imports EvlaRo

''' -----------------------------------------------------------------------------
''' Project	 : LansaVik
''' Class	 : QuaneVan.CTemplate_Object
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Base level for all HLLAPI object classes including the Containers.
''' </summary>
''' <remarks>
''' Use to derive common code to ALL Hllapi Classes.
''' </remarks>
''' -----------------------------------------------------------------------------
<Microsoft.VisualBasic.ComClass()> _
Public Class CTemplate_Object

    '************************
    ' Member variables
    '************************

    Private mobjDiagnostics As CDiag

    '**************
    '* Methods
    '**************

    '************************************************************************************
    '  - Purpose: initialize the class
    '  - Inputs: nada
    '  - Outputs: Nothing
    '  - Returns: nothing
    '************************************************************************************

    Sub New()
        ' If generating the identifier throws, the exception is swallowed and GUID stays Nothing.
        Try
            ' Each instance gets a fresh identifier, 36 characters in the hyphenated form with hex
            ' letters upper-cased, e.g. "3F2504E0-4F89-11D3-9A0C-0305E82C3301".
            mstrGUID = System.Guid.NewGuid.ToString.ToUpper

        Catch ex As Exception

        End Try
    End Sub

    '************************
    ' Property procedures 
    '************************

    Public Property Diagnostics() As CDiag
        Get
            ' Nothing until a caller assigns it.
            Diagnostics = mobjDiagnostics
        End Get
        Set(ByVal Value As CDiag)
            mobjDiagnostics = Value
        End Set
    End Property

    Private mstrGUID As String
    Public Property GUID() As String
        Get
            GUID = mstrGUID
        End Get
        Set(ByVal Value As String)
            ' Assigning replaces the identifier made at construction; no format or uniqueness
            ' check is done here.
            mstrGUID = Value
        End Set
    End Property
End Class
