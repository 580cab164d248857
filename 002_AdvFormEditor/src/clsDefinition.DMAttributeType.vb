' Declares the DM attribute kinds, folder and title, inside the partial clsDefinition class.
Imports afCommon.CommonDefinition

Partial Public Class clsDefinition
    ''-------------------------------------------------------------------------------
    ''  式様書：フォームエディタのデータベース設計書
    ''  設計書「FORM_TITLE」テーブルのTITLE_ATTRIBUTEの値参照場所
    ''-------------------------------------------------------------------------------
    Public Enum enumDMAttributeType
        ''' <summary>
        ''' The numbers are explicit, so stored values keep their meaning if members are reordered.
        ''' </summary>
        FolderType = 1
        TitleType = 2
    End Enum
End Class
