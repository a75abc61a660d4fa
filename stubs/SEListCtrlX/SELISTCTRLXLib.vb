' Stand-in for the enumerations of the host's ActiveX list control (SELISTCTRLXLib), with the
' members the SEER calculators name. The stand-in control (AxSEListCtrlX.vb) reads them.
Namespace SELISTCTRLXLib

    ''' <summary>
    ''' Where InsertItem puts a row. The calculators write their rows in display order under many
    ''' names; the stand-in appends every row after the last one, whatever the value.
    ''' </summary>
    Public Enum SELVInsertAfter
        SELVInsertFirst = -65535
        SELVInsertBeforeFirst = -65535
        SELVI_LAST = -65534
        SELLVI_LAST = -65534
        SELVInsertAfter_Last = -65534
        SELVInsertAtEnd = -65534
        SELVInsertLast = -65534
        SELVKInsertLast = -65534
        seListTail = -65534
        svInsertAfterLast = -65534
        constSELVInsertAfterDefault = -65534
        SI_AFTER_ROOT = -65534
        SELVIA_SORTASCENDING = -65533
    End Enum

    ''' <summary>Which arguments of SetItem/GetItem count: text 1, state 8, cell data 4, list 2048.</summary>
    <Flags()> Public Enum SELVItemMask
        SELVItemText = 1
        SELVItemData = 4
        SELVItemState = 8
        SELVItemStringList = 2048
        SELVItemCellType = 4096
    End Enum

    ''' <summary>Cell and column formats used as masks by the calculators.</summary>
    Public Enum SELVColFmtMask
        SELVColFmtText = 1
        SELVColFmtDisplayString = 5
        SELVColFmtStringListEditOrText = 2061
        SELVColFmtCellItemType = 4109
    End Enum

    Public Enum SELVHdrFmtMask
        SELVHdrFmtDefault = 0
        SELVHdrFmtTextLeft = 1
    End Enum

    ''' <summary>Format of a list cell: its list index counts from 0 or from a given start.</summary>
    <Flags()> Public Enum SELVStringListFmt
        SELVStringListFmtEditing = 1
        SELVStringListFmtTextOrEdit = 2
        SELVStringListFmtIntFromZero = 4
        SELVStringListFmtIntFromCustomStart = 8
    End Enum

    Public Enum SELVColumnFmt
        SEVColumnFmtCustom = 1
    End Enum

    <Flags()> Public Enum SEVFormat
        SEVFormatLeft = 0
        SEVFormatRight = 2
        SEVFormatVCenter = 4
        SEVFormatName = 8
    End Enum

    Public Enum SELVCellItemTypeMask
        SELVCellItemTypeComboEditable = 2
    End Enum

    ''' <summary>Font style of the cells the user has changed (SetDirtyCellFontType).</summary>
    Public Enum SEDDirtyFontType
        SedDirtyFontItalic = 1
    End Enum

    Public Enum SELFontDirtyFlagConstants
        seFontDirtyItalic = 1
    End Enum

    Public Enum SELAttributeTypeConstants
        seAttributeAsStringConst = 0
    End Enum

    Public Enum SELColTypeConstants
        seColStringList = 1
    End Enum

    Public Enum SELColAlignmentConstants
        seColAlignLeft = 0
    End Enum

    Public Enum SELColHeaderAlignConstants
        seColHeaderAlignCenter = 2
    End Enum

    ''' <summary>Origin of a value shown in a list: typed by the user (the flag of a row added for input).</summary>
    Public Enum SELFlag
        SELFlag_UserInput = 0
    End Enum

End Namespace
