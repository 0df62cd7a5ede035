' Stand-in for ESCore11's enumerations. The site spells one member several ways from file to
' file; every spelling is a member, and spellings of one meaning share one value.

' Table styles, as the template XML's t/@s holds them: 1 a fixed one-record form, 2 records in
' rows, 3 records in columns, 4 a cross table (rows and columns, kept as T_0/T_1/T_2). Main1 keeps
' rows from being deleted across a table of records in columns (RegionTab) and columns across one
' of records in rows (CellTab).
Public Enum CESEnum_TabStyle
    Fixed = 1
    BC_1Row = 1
    None = 1
    c_Area = 1
    Tabstyle_single = 1
    esTabStyle_Structure = 1
    es_TABSTYLE_TS = 1
    TabStyle_FixTable = 1
    TabStyleData = 1
    g_cESTS_Interval = 1
    KeepLeft = 2
    BC_2Rows = 2
    moCol_ = 2
    c_Row = 2
    Tabstyle_List = 2
    TabStyle_HorzTable = 2
    es_TABSTYLE_HZ = 2
    common_form = 2
    g_cESTS_Horizontal = 2
    cESVert = 2
    CellTab = 2
    KeepTop = 3
    BC_2Cols = 3
    moRow_ = 3
    c_Column = 3
    Tabstyle_Tree = 3
    TabStyle_VertTable = 3
    es_TABSTYLE_VT = 3
    g_cESTS_Vertical = 3
    cESHori = 3
    RegionTab = 3
    KeepBoth = 4
    ES_CrossTab = 4
    ES_ST_Pivot = 4
    DHTML_ = 4
    c_Form = 4
    Tabstyle_Crosstab = 4
    esTabStyle_MX = 4
    esTabStyleVForm = 4
    TabStyle_Enumeration = 4
    g_cESTS_Select = 4
    cESComb = 4
End Enum

' Which part of a cross table a field heads: 1 the row heads, 2 the column heads.
Public Enum CESEnum_HeadMark
    cESNoHead = 0
    cESFixCol = 1
    cESFixRow = 2
End Enum

' How a field takes its standard values. A dynamic field picks its list or tree at run time;
' the picture and date kinds are compared with the field's base type (ESCommon's CESEnum_BaseType).
Public Enum CESEnum_StdType
    STNoStd = 0
    stdRefStdById = 0
    cESListFld = 1
    eSTD_TREE = 2
    g_cESStdT_Tree = 2
    stdRefDynamicStd = 3
    eSTD_TABLETREE = 3
    g_cESStdT_DynamicTree = 3
    cESAutoUpdateFld = 3
    cESDateTimeFld = 3
    cESPictureFld = 6
End Enum

Public Enum CESEnum_ScopeOfFpMatch
    es_SOF_sameDir = 0
    es_SOF_Rtf = 1
    es_SOF_usingRtf = 2
End Enum

Public Enum CESEnum_RtnTypeOnFpMatched
    es_RTOF_Recordset = 0
    es_RTOF_Value = 1
End Enum

Public Enum CESEnum_FldMeanForFpMatch
    es_FMFM_None = 0
End Enum

Public Enum CESEnum_ExcelRuleType
    AppManual = 7
End Enum

Public Enum CESEnum_RuleParamType
    cstRuleParam_Field = 1
End Enum

Public Enum CESEnum_PrintType
    EXP_RT = 1
End Enum

' A field's f/@s in the template XML, on the scale of the site's editStyle.
Public Enum CESEnum_tdStyle
    [readonly] = -1
    hidden = -3
End Enum

Public Enum editStyle_old
    noEdit = -1
End Enum

Public Enum CESEnum_wftaskCoManner
    cstCoOne = 0
End Enum

Public Enum Enum_LinkType
    enuLToNothing = 0
    Enum_Link_Href = 2
End Enum

' What a fill rule does with the fields it fills; the ops that erase values share one value.
Public Enum Enum_RuleFillOp
    fillOp_Overwrite = 1
    copyValueFrom = 1
    CLEAR = 1
    setNull = 1
    fillOp_Append = 2
    clickButton = 3
End Enum

' When a rule runs; a rule's op holds a comma list of these.
Public Enum Enum_esRuleOp
    removeEmpty = 1
    immuneReadOnly = 2
    openDo = 3
    openTemp = 4
    es_rule_op_add = 5
    esUpdate = 5
    es_rule_op_modify = 6
    esDelete = 6
End Enum

Public Enum Enum_esRuleType
    es_rule_batchAtPreSave = 1
End Enum

Public Enum Enum_TmpAcl
    Enum_Acl_UseNode = 1
End Enum

' Work-item states: 0 to do, 1 in process, 2 done; -1 all of them.
Public Enum CESEnum_wiState
    All = -1
    ESP_WS_ALL = -1
    sf_all = -1
    escwi_user = -1
    escwi_none = 0
    todo = 0
    ESP_WI_State_Todo = 0
    CESEnum_wiState_ON_PROCESSING = 1
End Enum

Public Enum CESEnum_wiState1
    swi_none = 0
End Enum

Public Enum CESEnum_TmpReadScope
    rs_self = 0
    rs_superInProc = 1
    rs_subInProc = 2
    rs_byFlds = 3
    rs_bySpecAuth = 4
End Enum

Public Enum CESEnum_ObjType
    escot_View = 1
End Enum

Public Enum ESQryObjType
    esqtView = 1
End Enum

' What GetOne looks a standard tree or list up by: 1 its id, 2 its name (the pages pass 2 for names).
Public Enum CESEnum_STDTree
    cESId = 1
End Enum

Public Enum CESEnum_StdListField
    cESEN = 2
End Enum

' How a standard tree builds its nodes from its data.
Public Enum CESEnum_TreeStyle
    eTreeSTY_BY_CODELENPOS = 0
    g_cESTree_Simple = 0
    eTreeSTY_BY_CODELEN = 1
    g_cESTree_Complex = 1
    eTreeSTY_NORMAL = 2
    g_cESTree_Cascade = 2
End Enum

' What a cell of the book shows, by the cell's bt: text, a picture, a linked file, or a URL (20).
Public Enum CESEnum_BlockType
    cell = 2
    img = 6
    hrefworkbook = 7
    hrefUrl = 20
End Enum

' A cell border's line style in the template's layout XML, on the spreadsheet's scale.
Public Enum CESEnum_BorderLineStyle
    BorderLineStyle_Single = 1
    BorderLineStyle_DashDot = 4
    BorderLineStyle_DashDotDot = 5
    BorderLineStyle_SlantDashDot = 13
    BorderLineStyle_Dash = -4115
    BorderLineStyle_Dot = -4118
    BorderLineStyle_Double = -4119
End Enum

' The calculation depth of a formula range the parser could not place.
Public Enum CESEnum_ParseDeep
    nomatch = -1
End Enum

' The kind of a menu item's object; model objects (5) stay out of the menus.
Public Enum objectType
    modelObj = 5
End Enum

' Error numbers the library reports itself.
Public Interface IErrorInfo
    Enum LocalErrNum
        invalidFormula = 1
    End Enum
End Interface
