Module basAdvMobileGeneDefine
    'ダウンロードファイルパス
    Public Const WFS_STR_DATA_MOBILE_FILE As String = "\DATA\ADVMOBILEFORMASP.DAT"   'フォームデータ出力 Navi Public戻し

End Module
