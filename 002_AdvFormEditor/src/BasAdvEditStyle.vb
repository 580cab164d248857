''' <summary>
''' Names the CSS classes the editor assigns. They cover required labels, input and display fields
''' split by text, number and date, and the row box and row title of detail blocks. The values carry
''' no leading dot, unlike the mobile selectors.
''' </summary>
Module basAdvEditStyle
    'Cssclass
    Public Const STYLE_CLASS_MUST As String = "lbl_req"
    Public Const STYLE_CLASS_LABEL_INPUT As String = "label_input"
    Public Const STYLE_CLASS_INPUT_CHAR As String = "input_str"
    Public Const STYLE_CLASS_INPUT_NUMBER As String = "input_num"
    Public Const STYLE_CLASS_DISP As String = "disp_str"
    Public Const STYLE_CLASS_DISP_NUMBER As String = "disp_num"
    Public Const STYLE_CLASS_DISP_VAL As String = "disp_val"
    Public Const STYLE_CLASS_INPUT_DATE As String = "label_date"
    Public Const STYLE_CLASS_DISP_DATE As String = "disp_date"

    'ブロックソース部分
    Public Const STYLE_CLASS_DETAIL_ROWBOX As String = "row_box"
    Public Const STYLE_CLASS_DETAIL_ROWTITLE As String = "row_title"

End Module
