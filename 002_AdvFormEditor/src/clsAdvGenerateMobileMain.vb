Option Strict On
Imports VB = Microsoft.VisualBasic
Imports System.Text

Partial Public Class clsAdvGenerateMobileMain

    ''' =========================================================================
    ''' <summary>
    '''     HTMLパーツを出力する関数
    ''' </summary>
    ''' <returns>HTMLパーツ</returns>
    ''' =========================================================================
    Private Function mOutputMobileHtmlParts() As String
        Dim strflowHTML As New StringBuilder()
        ' Only detail blocks are renumbered, starting at 2 and following the form's block order.
        ' Other block types keep whatever index they already have.
        Dim intBlockIndex As Integer = 2

        For Each udtBlock As Entity.Block.clsBlockCtrl In mobjForm.pobjBlock
            If udtBlock.penumBlockType = clsDefinition.enumBlockType.DetailBlock Then
                udtBlock.pobjBlock.pintBlockIndex = intBlockIndex
                intBlockIndex = intBlockIndex + 1
                udtBlock.pobjBlock.pstrBlockName = udtBlock.DetailBlockHeadID
            End If
            ' All tabs are removed from the block markup, including any tab inside the generated
            ' text, not only the indentation.
            strflowHTML.Append(udtBlock.pobjBlock.GetHTMLLayoutBlock(vbTab, True).Replace(vbTab, String.Empty))
        Next udtBlock

        ' An empty string is returned when the form has no blocks.
        Return strflowHTML.ToString()
    End Function

    ''' =========================================================================
    ''' <summary>
    '''     携帯画面の設定ファイル（ASPXファイルのパス & ".Form.config"）を出力する関数。
    '''     clsAdvFormDBAccess.mGetDeSerializeData がこのファイルを読み込む。
    ''' </summary>
    ''' <param name="vstrOutputPath">出力したASPXファイルパス</param>
    ''' =========================================================================
    Private Sub mCreateConfig(ByVal vstrOutputPath As String)
        Dim objAdvFormDB As New FENDADEX.EV.AF.Mobile.Form.Function.clsAdvFormDBAccess
        Using objWriter As New IO.StreamWriter(vstrOutputPath & ".Form.config")
            Dim objSerializer As New Xml.Serialization.XmlSerializer(GetType(FENDADEX.EV.AF.Mobile.Form.Function.clsAdvFormDBAccess))
            objSerializer.Serialize(objWriter, objAdvFormDB)
        End Using
    End Sub

End Class
