Public Class CEnums

    ''' <summary>
    ''' Members are numbered from 0 in declaration order, so reordering them changes their stored
    ''' values.
    ''' </summary>
    Public Enum enum_ButtonType
        ButtonType_MenuButton
        ButtonType_HotButton
        ' A menu button whose menu is built on its click (frmPanel.btnMain_Click): one value with MenuButton.
        ButtonType_NotSet = ButtonType_MenuButton
    End Enum

    Public Enum enum_IconType
        enmIconType_FoxtrotX
        enmIconType_Alvitro
        enmIconType_FoxtrotXBusy
    End Enum

    Public Enum enum_TraceType
        TraceType_TraceDetailed
        TraceType_TraceSimple
    End Enum

End Class
