''' <summary>
''' Values of the elem attribute setting, as the parts name them.
''' </summary>
Public Enum genmElemAttribute
    defaultValue = 1
    EAE_Type = 2
    eAlt = 3
    eHref = 4
    ElemAltAttribName = 5
    ElemAttribute_Caption = 6
    ElemAttribute_CellIndex = 7
    ElemAttribute_Cols = 8
    ElemAttribute_Headers = 9
    ElemAttribute_Summary = 10
    ElemHRefAttribName = 11
    ElemSrcAttribName = 12
    ElemTypeAttribName = 13
    ElemValueAttribName = 14
    eName = 15
    eNameAttrib = 16
    enmElemAttribute_Checked = 17
    eSrc = 18
    eType = 19
    File = 20
    gEA_Link = 21
    giELEMATT_NAME = 22
    innerHTML = 23
    title = 24
    Value = 25
    ' Other names the parts use for the members above; each reads back as that member.
    ElemAttribute_Alt = eAlt
    gEA_Alt = eAlt
    ELEM_ATTRIBUTE_HREF = eHref
    ElemAttribute_href = eHref
    ElemAttribute_Name = eName
    ElemName = eName
    enmElemAttribute_Name = eName
    gEA_Name = eName
    genmElemAttributeName = eName
    Name = eName
    ElemAttribute_Checked = enmElemAttribute_Checked
    ElemAttribute_Src = eSrc
    gEA_Src = eSrc
    ElemAttribute_Type = eType
    gEA_Type = eType
    geaType = eType
    genmElemAttributeType = eType
    ElemAttribute_Value = Value
    eValue = Value
    gEA_Value = Value
    value_ = Value
End Enum
