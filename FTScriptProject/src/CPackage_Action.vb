Option Explicit On

Imports FTCollection
Imports JalriRel
Imports EvlaRo
Imports GalvoTra

''' <summary>
''' A COM-visible action entry. It holds a type, a place in the package list (Order), a GUID
''' identity and a set of extension properties.
''' </summary>
<ComClass()>
Public Class CPackage_Action

#Region "Class Variables"

    Private mobjExtProp As CProperties            'Extension Property
    Private mobjDiagnostics As CDiag

#End Region

#Region "Class Properties"

    Public Property Diagnostics As CDiag
        Set(value As CDiag)
            mobjDiagnostics = value
            ' The same trace object is passed on to the extension properties.
            mobjExtProp.Diagnostics = mobjDiagnostics
        End Set
        Get
            Diagnostics = mobjDiagnostics
        End Get
    End Property


    'Dirty Flag...Created one of these	as i saw no Category was set to	show
    'Import/Export 	Properties in Packages.Which Property would have	been
    'the correct	choice?	Dirty flag makes the most sense	to me.
    Public Property Dirty() As CDirty


    ''' <summary>
    ''' Extension Property for a CPackage_Action object
    ''' </summary>
    Public Property ExtProp() As CProperties
        Set(value As CProperties)
            mobjExtProp = value
        End Set
        Get
            ExtProp = mobjExtProp
        End Get
    End Property


    Public Property GUID As String

    Public Property Order As Integer

    Public Property PackageActionType As genmPackageActionTypes

#End Region

#Region "Class Methods"

    Public Sub New()

        Try
            'Create the extension properties Collection for the Package Action object
            mobjExtProp = New CProperties

            ' Each new action gets a fresh upper-case GUID. Copy keeps that GUID unless
            ' blnCopyGUID is True, so copies stay distinct by default.
            GUID = System.Guid.NewGuid.ToString.ToUpper
            ' Set a real type before adding this action, because CPackage_Actions refuses
            ' enmNone.
            PackageActionType = 0
            Order = 0
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copy the properties of the specified Package Action object into this Package Action object.
    ''' </summary>
    ''' <remarks>Master as of 3/21/2018</remarks>
    Public Sub Copy(ByRef objSourcePackageAction As CPackage_Action, Optional blnCopyGUID As Boolean = False)

        On Error GoTo PROC_ERR
        If blnCopyGUID = True Then GUID = objSourcePackageAction.GUID
        PackageActionType = objSourcePackageAction.PackageActionType
        ' Order is copied as is, so MoveUp and MoveDown can adjust it before re-adding.
        Order = objSourcePackageAction.Order
        ExtProp.Copy(objSourcePackageAction.ExtProp)
        On Error Resume Next

        Exit Sub

PROC_ERR:
        If Not mobjDiagnostics Is Nothing Then
            If mobjDiagnostics.IsTraceOn Then
                mobjDiagnostics.AddTraceItem(System.Reflection.MethodBase.GetCurrentMethod, "Error = '" & Err.ToString & "'")
            End If
        End If
        ' After logging, the failing step is skipped and the remaining steps still run, so the
        ' caller may get a partial copy and no error.
        Resume Next

    End Sub

#End Region

End Class
