Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The program's images (My Project/Resources.resx).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Foxtrot.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property ADD_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ADD_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ADD_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ADD_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BOOKMARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BOOKMARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BOOKMARK_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BOOKMARK_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BOOKMARK_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BOOKMARK_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BREAKPOINT_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BREAKPOINT_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BREAKPOINT_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BREAKPOINT_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BROWSE_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BROWSE_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BROWSE_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BROWSE_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CLOSE_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CLOSE_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property COPY_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("COPY_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property COPY_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("COPY_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CUT_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CUT_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CUT_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CUT_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CYTEMEX_FOXTROT_RPA_LOGO() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CYTEMEX_FOXTROT_RPA_LOGO", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DELETE_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DELETE_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DELETE_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DELETE_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DIAG_OPTIONS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DIAG_OPTIONS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DIAG_STOPLOG() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DIAG_STOPLOG", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DONTRUNAFTER_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DONTRUNAFTER_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DONTRUNAFTER_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DONTRUNAFTER_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DONTRUNBEFORE_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DONTRUNBEFORE_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DONTRUNBEFORE_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DONTRUNBEFORE_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DONTRUNONERROR_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DONTRUNONERROR_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DONTRUNONERROR_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DONTRUNONERROR_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DRAGDROPSIGN_DROPHERE_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DRAGDROPSIGN_DROPHERE_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DRAGDROPSIGN_DROPHERE_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DRAGDROPSIGN_DROPHERE_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DUPLICATE_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DUPLICATE_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DUPLICATE_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DUPLICATE_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EDIT_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EDIT_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EDIT_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EDIT_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ERRORTASK_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ERRORTASK_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ERRORTASK_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ERRORTASK_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FILECONVERSIONARROW_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FILECONVERSIONARROW_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FOX_128x128() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FOX_128x128", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FOX_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FOX_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FSP_128x128() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FSP_128x128", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FSP_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FSP_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GOHERE_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GOHERE_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GOHERE_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("GOHERE_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HELP_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HELP_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HELP_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HELP_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LOCK_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LOCK_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LOCK_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LOCK_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LOG_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LOG_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MAIN_HOME() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MAIN_HOME", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MAIN_REDO() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MAIN_REDO", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MAIN_UNDO() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MAIN_UNDO", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MINICROSSHAIRS_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MINICROSSHAIRS_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MINICROSSHAIRS_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MINICROSSHAIRS_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NEWPROJECT_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NEWPROJECT_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NEWPROJECT_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NEWPROJECT_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NOCOLOR_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NOCOLOR_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NOCOLOR_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NOCOLOR_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OPENDATA_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OPENDATA_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OPENDATA_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OPENDATA_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PASTE_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PASTE_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PASTE_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PASTE_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PREVIEWUNAVAILABLE_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PREVIEWUNAVAILABLE_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PREVIEWUNAVAILABLE_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PREVIEWUNAVAILABLE_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property QUICKEDIT_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("QUICKEDIT_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property QUICKEDIT_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("QUICKEDIT_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property REFRESH_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("REFRESH_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RIGHTNAVARROW_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RIGHTNAVARROW_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RPA_128x128() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RPA_128x128", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RPA_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RPA_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RUNAFTER_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RUNAFTER_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RUNAFTER_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RUNAFTER_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RUNBAR_PAUSE() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RUNBAR_PAUSE", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RUNBAR_PLAY() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RUNBAR_PLAY", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RUNBAR_REWIND() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RUNBAR_REWIND", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RUNBAR_STOP() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RUNBAR_STOP", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RUNBEFORE_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RUNBEFORE_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RUNBEFORE_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RUNBEFORE_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SAVE_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SAVE_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SAVE_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SAVE_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SEARCHBACKWARD_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SEARCHBACKWARD_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SEARCHFORWARD_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SEARCHFORWARD_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SEARCHICON() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SEARCHICON", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SEARCH_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SEARCH_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SELECTORDARK_FOXTROT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SELECTORDARK_FOXTROT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SELECTORLIGHT_FOXTROT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SELECTORLIGHT_FOXTROT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property START_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("START_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property START_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("START_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UNLOCK_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UNLOCK_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UNLOCK_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UNLOCK_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UPGRADE_DARK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UPGRADE_DARK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UPGRADE_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UPGRADE_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WARNING_LIGHT() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WARNING_LIGHT", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CytemexFoxtrotRPA() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("CytemexFoxtrotRPA", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

    End Module

End Namespace
