' Shared helpers used by the form classes. They load an XML settings file into an object, grow an
' array one item at a time, and append to HTML attributes. They also convert text to numbers and
' dates, strip bracket or quote wrappers from column names, and build the GetFormData request sent
' by mLoadFormData.
Imports FENDADEX.MobileConnector.Workflow
Imports System.IO
Imports System.Xml.Serialization
''' <summary>
''' 汎用的なロジック
''' </summary>
Public Class clsMethod
    ''' <summary>
    ''' オブジェクトを逆シリアル化します
    ''' </summary>
    ''' <typeparam name="T">タイプ</typeparam>
    ''' <param name="vstrPath">ファイルパス</param>
    ''' <returns>オブジェクト</returns>
    Public Shared Function mDeSerializeObjectXMLFile(Of T)(ByVal vstrPath As String) As T
        Dim objReadFileStream As FileStream = Nothing
        Dim objSerializer As XmlSerializer = Nothing
        Dim objDeserializedObject As T = Nothing
        Try
            ' The file is opened read-only with FileShare.ReadWrite, so it can still be read while
            ' another process has it open for writing. A missing file throws here.
            objReadFileStream = New FileStream(vstrPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            objSerializer = New XmlSerializer(GetType(T))
            objDeserializedObject = CType(objSerializer.Deserialize(objReadFileStream), T)
            objReadFileStream.Close()
            objReadFileStream = Nothing
            objSerializer = Nothing
            Return objDeserializedObject
        Catch ex As Exception
        Throw ex
        Finally
            If objReadFileStream IsNot Nothing Then
                objReadFileStream.Close()
            End If
        End Try
    End Function
    ''' <summary>
    ''' 配列のサイズを拡張して追加します。
    ''' </summary>
    ''' <typeparam name="T">タイプ</typeparam>
    ''' <param name="raobjTarget">配列</param>
    ''' <param name="vobjAdd">追加対象</param>
    ''' <remarks>1件追加する方法です</remarks>
    Public Shared Sub mArrayAdd(Of T)(ByRef raobjTarget() As T, ByVal vobjAdd As T)
        ' The array grows by exactly one per call and is copied each time. Nothing becomes length
        ' 1, and length 2 becomes length 3 with the new item at index 2, because ReDim takes the
        ' upper bound.
        If raobjTarget Is Nothing Then
            ReDim raobjTarget(0)
            raobjTarget(0) = vobjAdd
        Else
            ReDim Preserve raobjTarget(raobjTarget.Length)
            raobjTarget(raobjTarget.Length - 1) = vobjAdd
        End If
    End Sub
    ''' <summary>
    ''' Htmlのコントロールに値を追加します
    ''' </summary>
    ''' <param name="robjControl">HtmlControl</param>
    ''' <param name="vstrKey">key</param>
    ''' <param name="vstrItem">item</param>
    Public Shared Sub mHTMLAttributeAdd(ByRef robjControl As System.Web.UI.HtmlControls.HtmlControl, ByVal vstrKey As String, ByVal vstrItem As String)
        ' Values are joined with no separator, so an existing 'a();' plus 'b();' gives 'a();b();'.
        ' Add on an existing key replaces its value with the joined string.
        If robjControl.Attributes(vstrKey) IsNot Nothing Then
            robjControl.Attributes.Add(vstrKey, robjControl.Attributes(vstrKey) & vstrItem)
        Else
            robjControl.Attributes.Add(vstrKey, vstrItem)
        End If
    End Sub
    ''' <summary>
    ''' 数値に変換
    ''' </summary>
    ''' <param name="vstrData">対象文字列</param>
    ''' <returns>数値</returns>
    Public Shared Function mGetDoubleParse(ByVal vstrData As String) As Double
        Dim strWork As String
        If Not IsNothing(vstrData) Then
            strWork = vstrData.Trim
        Else
            strWork = ""
        End If
        ' Backslashes, commas and spaces are removed, so ' 1,234.5 ' gives 1234.5. Nothing, or a
        ' string left empty, gives 0; text that is still not numeric makes CDbl throw.
        strWork = Replace(strWork, "\", "")
        strWork = Replace(strWork, ",", "")
        strWork = Replace(strWork, " ", "")
        If strWork = "" Then
            Return 0.0
        End If
        If InStr(strWork, ".") > 1 Then
            Return CDbl(strWork)
        Else
            Return CDbl(strWork)
        End If
    End Function
    ''' <summary>
    ''' 日付型に変換します。数値の場合合う形式に変換してくれます
    ''' </summary>
    ''' <param name="vstrTarget">対象</param>
    ''' <returns>日付型</returns>
    Public Shared Function mAdvDateParse(ByVal vstrTarget As String) As Date
        Dim dtmValue As Date
        Try
            ' Any string Date.TryParse accepts is used directly. Only when it fails are the digit
            ' forms tried: 20100101 is formatted to 2010/01/01, and 20100101000000 to 2010/01/01
            ' 00:00:00, before parsing. A Nothing argument fails TryParse and then throws on
            ' Length.
            If Date.TryParse(vstrTarget, dtmValue) = False Then
                Select Case vstrTarget.Length
                    Case 8
                        '20100101
                        dtmValue = Date.Parse(Format(Integer.Parse(vstrTarget), "0000/00/00"))
                    Case 14
                        '20100101000000
                        dtmValue = Date.Parse(Format(Long.Parse(vstrTarget), "0000/00/00 00:00:00"))
                    Case Else
                        ' Any other length gets this message. An 8- or 14-character string
                        ' containing non-digits throws from Parse instead.
                        Throw New Exception(String.Format("{0}を日付型に変換できません", vstrTarget))
                End Select
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return dtmValue
    End Function
    ''' <summary>
    ''' 特殊文字コラムを外す事ができます
    ''' </summary>
    ''' <param name="vstrTarget">対象</param>
    ''' <param name="renumEscapeType">EscapeType</param>
    ''' <returns>コラムタイプを外した値</returns>
    Public Shared Function ColumnEscapeType(ByVal vstrTarget As String, ByRef renumEscapeType As clsDefinition.enumColumnEscapeType) As String
        ' Strings of two characters or fewer come back unchanged, so '[]' stays '[]'. '[Col]'
        ' gives 'Col' with BracketType, and '"Col"' gives 'Col' with DoubleQuotation. When nothing
        ' is stripped, renumEscapeType keeps the value the caller gave it.
        If String.IsNullOrEmpty(vstrTarget) Then Return vstrTarget
        If vstrTarget.Length <= 2 Then Return vstrTarget
        Dim strFirst As String
        strFirst = vstrTarget.Substring(0, 1)
        Select Case strFirst
            Case "["
                ' Only the final character is checked, so '[a]b]' becomes 'a]b'.
                If vstrTarget.LastIndexOf("]") = vstrTarget.Length - 1 Then
                    renumEscapeType = clsDefinition.enumColumnEscapeType.BracketType
                    Return vstrTarget.Substring(1, vstrTarget.Length - 2)
                End If
            Case """"
                If vstrTarget.LastIndexOf("""") = vstrTarget.Length - 1 Then
                    renumEscapeType = clsDefinition.enumColumnEscapeType.DoubleQuotation
                    Return vstrTarget.Substring(1, vstrTarget.Length - 2)
                End If
        End Select
        Return vstrTarget
    End Function
    ''' <summary>
    ''' 文字列をエンコードします
    ''' </summary>
    ''' <param name="vstrData">エンコード対象</param>
    ''' <returns>エンコード後文字列</returns>
    Public Shared Function mGetXmlEncodeString(ByVal vstrData As String) As String
        ' Delegates to basAdvMisc; mGetFormDataGetXML passes every value through this method.
        Return basAdvMisc.mGetXmlEncodeString(vstrData)
    End Function
    ''' <summary>
    ''' フォームデーター取得XMLを取得
    ''' </summary>
    Public Shared Function mGetFormDataGetXML(ByVal vintJobNo As Integer, _
                                       ByVal vstrUserNum As String, _
                                       ByVal vstrStageLabel As String) As String
        Dim strWork As New System.Text.StringBuilder
        ' Builds a GetFormData element in the AdvWs namespace containing UserNum, StageLabelKey
        ' and JobNum in that order. The job number is converted to text before it is passed
        ' through mGetXmlEncodeString.
        strWork.Append("<?xml version=""1.0"" encoding=""Shift_JIS"" ?>")
        strWork.Append("<GetFormData xmlns=""AdvWs"">")
        ' ユーザーナンバータグセット
        strWork.AppendFormat("<UserNum>{0}</UserNum>", mGetXmlEncodeString(vstrUserNum))
        ' ステージラベルタグセット
        strWork.AppendFormat("<StageLabelKey>{0}</StageLabelKey>", mGetXmlEncodeString(vstrStageLabel))
        ' ジョブナンバータグセット
        strWork.AppendFormat("<JobNum>{0}</JobNum>", mGetXmlEncodeString(CStr(vintJobNo)))
        strWork.Append("</GetFormData>")
        Return strWork.ToString
    End Function
End Class
