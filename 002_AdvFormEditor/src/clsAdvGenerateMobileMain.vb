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

End Class
