' Generates a mobile ASPX page from the line template DATA\ADVMOBILEFORMASP.DAT under the
' application path, then writes a config beside it. mGenerateASPX first runs mIsSetSaibanUserList
' to set the three user-list flags. It then streams the template through mOutputServerASPX, which
' hands each line to mOutputServerALine. That method rewrites the line, keeps it, or drops it
' according to the form's settings and the controls it holds. The title and user-list markers
' become expressions built by mSetTitleOutputAsp and mSetUserListOutputAsp. The paobjControl cache
' and the flags are shared by these methods, so the flags must be set before any template line is
' processed.
Option Strict On
Imports VB = Microsoft.VisualBasic
Partial Public Class clsAdvGenerateMobileMain

#Region "メンバー変数"
    ''' <summary>
    ''' Lazily filled by paobjControl from mobjForm.GetControls(True). Nothing in this class resets
    ''' it, so later changes to the form's controls are not seen by the same instance.
    ''' </summary>
    Private _paobjControl() As Entity.Control.clsControl
    Private mobjForm As Entity.Base.clsForm
#End Region

#Region "プロパティ"

    ''' =========================================================================
    ''' <summary>
    ''' フォームに絡んでいるコントロールをゲットします。<br/>
    ''' </summary>
    ''' <returns>コントロール </returns>
    ''' =========================================================================
    Default Public ReadOnly Property paobjControl(ByVal vblnGetDMAttribute As Boolean) As Entity.Control.clsControl()
        Get
            ' The first access of either variant fills the cache. Passing True returns the cached
            ' array itself. Passing False returns what RemoveControl gives after filtering out
            ' DMAttribute controls, and that filtering is repeated on every call.
            If _paobjControl Is Nothing Then
                _paobjControl = mobjForm.GetControls(True)
            End If
            If vblnGetDMAttribute = True Then
                Return _paobjControl
            Else
                Return RemoveControl(_paobjControl, enumControlType.DMAttribute)
            End If
        End Get
    End Property

#End Region


#Region "コンストラクタ"

    ''' =========================================================================
    ''' <summary>
    ''' コンストラクタ
    ''' <para>クラス変数設定を行う<br/></para>
    ''' </summary>
    ''' =========================================================================
    Public Sub New(ByVal objForm As Entity.Base.clsForm)
        ' Only stores the form; the control cache and the user-list flags are built on first use,
        ' not here.
        mobjForm = objForm
    End Sub
#End Region


#Region "クラスメソッド"

    Private mblnSaibanUserlist1 As Boolean = False  '採番ユーザーリスト１が採番かどうか
    Private mblnSaibanUserlist2 As Boolean = False  '採番ユーザーリスト２が採番かどうか
    Private mblnSaibanUserlist3 As Boolean = False  '採番ユーザーリスト３が採番かどうか

    ''' <summary>
    ''' Two double-quote characters, written into the generated code as an empty string literal when
    ''' a title or user list has no source control.
    ''' </summary>
    Private Const WFS_STR_NULL_SET As String = """"""   'NULLにするSET文

    ''' =========================================================================
    ''' <summary>
    '''     ASPXファイルを出力する関数。
    ''' </summary>
    ''' <param name="vstrOutputPath">出力するASPXファイルパス</param>
    ''' <param name="rstrErrMsg">エラーメッセージ</param>
    ''' <returns>True：OK、False：NG</returns>
    ''' =========================================================================
    Public Function mGenerateASPX( _
                            ByVal vstrOutputPath As String, _
                            ByRef rstrErrMsg As String _
                        ) As Boolean
        Dim blnRtn As Boolean = True

        Dim objAdvFormDB As FENDADEX.EV.AF.Mobile.Form.Function.clsAdvFormDBAccess = Nothing

        ' mIsSetSaibanUserList must run before the template pass. Otherwise every
        ' [@SAIBANUSERLIST@] line would be dropped, because all flags would still be False.
        Try

            '採番ユーザーリストが採番かどうか
            mIsSetSaibanUserList()

            ' The config is only created after the ASPX was written successfully. Its own outcome
            ' does not change blnRtn unless it throws.
            blnRtn = mOutputServerASPX(vstrOutputPath, rstrErrMsg)
            '==================================================
            'CONFIG生成
            '==================================================
            If blnRtn Then
                mCreateConfig(vstrOutputPath)
            End If
            '==================================================

        Catch excpt As Exception
            ' Catches exceptions from the flag check and from config creation, for example a
            ' missing key control in mIsSetSaibanUserList. Errors from the template pass itself
            ' are reported by mOutputServerASPX.
            blnRtn = False
            rstrErrMsg = excpt.Message
        End Try

        Return blnRtn
    End Function

    Private Function mOutputServerASPX(vstrOutputPath As String, ByRef rstrErrMsg As String) As Boolean
        Dim srDAT As IO.StreamReader = Nothing
        Dim swASPX As IO.StreamWriter = Nothing
        ' Marks the current stage for the error message: 0 while reading the template, 1 while
        ' transforming or writing. It starts at 0, so a failure opening the template is reported
        ' as a read error.
        Dim shtErrPos As Short
        Dim strErrMsg As String = Nothing
        Dim blnRtn As Boolean
        Dim intLineCount As Integer = 0

        blnRtn = True

        Dim objStr As New System.Text.StringBuilder()

        Try
            ' The template is read, and the output is written, with the system default ANSI code
            ' page rather than UTF-8.
            srDAT = New IO.StreamReader(mGetAppPath() & "\DATA\ADVMOBILEFORMASP.DAT", System.Text.Encoding.Default)
            ' From here on, failures creating the output file, transforming a line, or writing it
            ' are all reported as ASPX output errors.
            shtErrPos = 1
            ' Append is False, so an existing file at vstrOutputPath is overwritten.
            swASPX = New IO.StreamWriter(vstrOutputPath, False, System.Text.Encoding.Default)
            Do While srDAT.Peek >= 0
                intLineCount = intLineCount + 1
                shtErrPos = 0
                Dim strLineData As String = srDAT.ReadLine()
                shtErrPos = 1
                ' A Nothing result means the line is dropped from the output; an empty string
                ' still produces a blank line.
                Dim strskip1 As String = mOutputServerALine(strLineData)
                If strskip1 IsNot Nothing Then
                    swASPX.WriteLine(strskip1)
                End If
            Loop
            swASPX.Flush()
        Catch excpt As Exception
            ' If shtErrPos held any other value, strErrMsg would stay Nothing; the two assignments
            ' above cover both stages.
            If shtErrPos = 0 Then
                strErrMsg = "DATファイルの読み込みに失敗しました：" & vbLf & excpt.Message
            ElseIf shtErrPos = 1 Then
                strErrMsg = "ASPXファイルの出力に失敗しました：" & vbLf & excpt.Message
            End If
            blnRtn = False
        Finally
            ' Both streams are closed even on failure, so a failed run can leave a partially
            ' written ASPX file.
            If Not srDAT Is Nothing Then
                srDAT.Close()
            End If
            If Not swASPX Is Nothing Then
                swASPX.Close()
            End If
        End Try

        If blnRtn = False Then
            rstrErrMsg = strErrMsg
        End If
        Return blnRtn
    End Function

    Private Function mOutputServerALine(ByVal vstrLine As String) As String
        Dim pstrRtn As String = Nothing

        ' Markers are tested in this fixed order, and only the first one found on a line is
        ' handled. A line holding both [@FORMTITLE@] and [@DMFUNC@] only gets its title replaced,
        ' and the other marker stays in the output.
        If InStr(1, vstrLine, "[@FORMTITLE@]") > 0 Then
            pstrRtn = Replace(vstrLine, "[@FORMTITLE@]", mobjForm.pstrName)

        ElseIf InStr(1, vstrLine, "[@DMFUNC@]") > 0 Then
            ' The marker is only a switch: with document-management linkage (pintVFLink = 1) it is
            ' stripped and the line kept. Otherwise pstrRtn stays Nothing and the line is dropped.
            If mobjForm.pintVFLink = 1 Then
                pstrRtn = Replace(vstrLine, "[@DMFUNC@]", "")
            Else
                '文書管理連携なしの場合は、削除
            End If
        ElseIf InStr(1, vstrLine, "[@DMFUNCDISPNONE@]") > 0 Then
            ' Kept only when linkage is on and pshtDMDisplayForm is 1. The folder id and name
            ' placeholders are then filled in only on lines carrying this marker.
            If mobjForm.pintVFLink = 1 AndAlso _
                mobjForm.pshtDMDisplayForm = 1 Then
                pstrRtn = Replace(vstrLine, "[@DMFUNCDISPNONE@]", "")
                If InStr(1, pstrRtn, "[@DMFOLDERID@]") > 0 Then
                    pstrRtn = Replace(pstrRtn, "[@DMFOLDERID@]", mobjForm.pintDMFolderId.ToString())
                End If
                If InStr(1, pstrRtn, "[@DMFOLDERNAME@]") > 0 Then
                    pstrRtn = Replace(pstrRtn, "[@DMFOLDERNAME@]", mobjForm.pstrDMFolderName)
                End If
            End If

            '----- ページが分かれている場合、共通関数を含めない
        ElseIf InStr(1, vstrLine, "[@DATECOMM@]") > 0 Then
            ' The shared date-handling code is kept only if a date control exists among the
            ' non-DMAttribute controls.
            If mControlExist(Me.paobjControl(False), enumControlType.DateControl) = True Then
                pstrRtn = Replace(vstrLine, "[@DATECOMM@]", "")
            End If

            '----- タイトルSET
        ElseIf InStr(1, vstrLine, "[@SET-TITLE@]") > 0 Then
            pstrRtn = mSetTitleOutputAsp(vstrLine, Nothing)

            '----- 採番ユーザーリスト SET
        ElseIf InStr(1, vstrLine, "[@USERLIST1@]") > 0 Then
            pstrRtn = mSetUserListOutputAsp(vstrLine, 1, Nothing)
        ElseIf InStr(1, vstrLine, "[@USERLIST2@]") > 0 Then
            pstrRtn = mSetUserListOutputAsp(vstrLine, 2, Nothing)
        ElseIf InStr(1, vstrLine, "[@USERLIST3@]") > 0 Then
            pstrRtn = mSetUserListOutputAsp(vstrLine, 3, Nothing)

            '----- 関連申請クリアSET
        ElseIf InStr(1, vstrLine, "[@REFERENCECREATE@]") > 0 Then
            ' The whole template line is replaced by generated code. For each reference control it
            ' emits a block of strXml.Append calls that writes an empty LINK_ReferTitle1 value for
            ' that control's link table.
            Dim objRtnStr As New System.Text.StringBuilder

            '関連申請コントロール取得
            Dim paobjReference As Entity.Control.clsControl() = GetControl(mobjForm.GetControls(False), enumControlType.ReferenceControl)
            For Each udtRef As Entity.Control.clsControl In paobjReference
                Dim objCtrl As Entity.Control.clsCtrlReference = CType(udtRef.pobjCtrl, Entity.Control.clsCtrlReference)
                objRtnStr.AppendLine(vbTab & "'関連申請コントロールデータ作成")
                objRtnStr.AppendLine(vbTab & "strXml.Append(""<DBData>"")")
                ' The table name is the form table name, then _LINK, then the table index
                ' zero-padded to three digits. For example, table T_FORM with pintTableIndex 5
                ' gives T_FORM_LINK005.
                objRtnStr.AppendLine(vbTab & "strXml.Append(""<Common Table=""""" & mobjForm.pstrTableName & "_LINK" & String.Format("{0:D3}", objCtrl.pintTableIndex) & """"" AFJobNum=""""1"""" JobStat=""""0"""" />"")")
                objRtnStr.AppendLine(vbTab & "strXml.Append(""<Data Col=""""LINK_ReferTitle1"""" Value="""""""" />"")")
                objRtnStr.AppendLine(vbTab & "strXml.Append(""</DBData>"")")
            Next
            ' With no reference controls this is an empty string, so a blank line is written
            ' instead of dropping the line. AppendLine also leaves a trailing newline before
            ' WriteLine adds its own.
            pstrRtn = objRtnStr.ToString()

            '検印・日付セル(年月日)
        ElseIf InStr(1, vstrLine, "[@SEALDATETYPE@]") > 0 Then
            ' Kept only for seal settings 3 and 4; any other pshtSeal value drops the line.
            If mobjForm.pshtSeal = 3 OrElse mobjForm.pshtSeal = 4 Then
                pstrRtn = Replace(vstrLine, "[@SEALDATETYPE@]", "")
            End If

        ElseIf InStr(1, vstrLine, "[@ATTACHFUNC@]") > 0 Then
            If mobjForm.pblnAttach Then
                pstrRtn = Replace(vstrLine, "[@ATTACHFUNC@]", "")
            End If

        ElseIf InStr(1, vstrLine, "[@WINDOWONLOADCALC@]") > 0 Then
            ' Lines carrying this marker survive only when at least one calculation, detail
            ' calculation or detail sum control exists, excluding DMAttribute controls.
            Dim query = From p In Me.paobjControl(False) Where p.pshtType = enumControlType.CalcControl Or p.pshtType = enumControlType.DetailCalc Or p.pshtType = enumControlType.DetailSum
            If query.Any() = True Then
                pstrRtn = Replace(vstrLine, "[@WINDOWONLOADCALC@]", "")
            End If

            '----- スマートフォンHTML生成
        ElseIf InStr(1, vstrLine, "[@MOBILEHTML@]") > 0 Then
            ' The marker line is replaced wholesale by the mobile HTML fragment, so any other text
            ' on that line is discarded.
            pstrRtn = mOutputMobileHtmlParts()

            '----- 採番ユーザーのPostback処理(JavaScriptPostBack)
        ElseIf InStr(1, vstrLine, "[@SAIBANUSERLIST@]") > 0 Then

            '採番ユーザーリストのいずれかが採番ならJavaScriptPostBack生成
            If mblnSaibanUserlist1 = True OrElse _
               mblnSaibanUserlist2 = True OrElse _
               mblnSaibanUserlist3 = True Then
                'ajax-postback生成
                If InStr(1, vstrLine, "[@SAIBANUSERLIST1@]") > 0 OrElse InStr(1, vstrLine, "[@SAIBANUSERLIST2@]") > 0 OrElse InStr(1, vstrLine, "[@SAIBANUSERLIST3@]") > 0 Then
                    ' A numbered line is kept only if its own flag is set. For example, with only
                    ' user list 2 numbered, a [@SAIBANUSERLIST1@] line falls through every branch
                    ' and is dropped, while a [@SAIBANUSERLIST2@] line is kept. The removal only
                    ' succeeds when the generic and numbered markers sit next to each other in
                    ' exactly that order.
                    If InStr(1, vstrLine, "[@SAIBANUSERLIST1@]") > 0 AndAlso mblnSaibanUserlist1 = True Then
                        pstrRtn = Replace(vstrLine, "[@SAIBANUSERLIST@][@SAIBANUSERLIST1@]", "")
                    ElseIf InStr(1, vstrLine, "[@SAIBANUSERLIST2@]") > 0 AndAlso mblnSaibanUserlist2 = True Then
                        pstrRtn = Replace(vstrLine, "[@SAIBANUSERLIST@][@SAIBANUSERLIST2@]", "")
                    ElseIf InStr(1, vstrLine, "[@SAIBANUSERLIST3@]") > 0 AndAlso mblnSaibanUserlist3 = True Then
                        pstrRtn = Replace(vstrLine, "[@SAIBANUSERLIST@][@SAIBANUSERLIST3@]", "")
                    End If
                Else
                    ' A line with only the generic marker is kept whenever any one of the three
                    ' flags is set.
                    pstrRtn = Replace(vstrLine, "[@SAIBANUSERLIST@]", "")
                End If
            End If

            '----- その他の行
        Else
            ' Lines without any known marker are copied unchanged.
            pstrRtn = vstrLine

        End If

        Return pstrRtn
    End Function

#Region "タイトルSET文作成"
    ''' =========================================================================
    ''' <summary>
    ''' タイトル用SET作成(ASP)
    ''' </summary>
    ''' =========================================================================
    Public Function mSetTitleOutputAsp(ByVal vstrLine As String, _
                                    ByVal vstrRemoveKey As String _
                                    ) As String

        '不要なキーを削除
        If Not String.IsNullOrEmpty(vstrRemoveKey) Then
            ' Callers can strip an extra marker first; this file always passes Nothing, so nothing
            ' is removed here.
            vstrLine = vstrLine.Replace(vstrRemoveKey, "")
        End If

        'タイトルセット用コントロール存在チェック
        If IsNothing(mConvTitle(mobjForm.pstrSetTitle, mobjForm)) = True Then
            ' The setting is treated as "no title" both when mConvTitle yields Nothing and when
            ' the setting text contains なし. In both cases the marker becomes the empty literal.
            vstrLine = Replace(vstrLine, "[@SET-TITLE@]", WFS_STR_NULL_SET)

            'タイトルセット用コントロールがない場合は、NULLをセット(タイトルセット無しの場合)
        ElseIf InStr(mobjForm.pstrSetTitle, "なし") > 0 Then
            vstrLine = Replace(vstrLine, "[@SET-TITLE@]", WFS_STR_NULL_SET)
        Else
            Dim blnAdvCheck As Boolean = False
            Dim blnAdvTextNumeric As Boolean = False
            Dim blnAdvLabelCalc As Boolean = False
            Dim blnAdvDate As Boolean = False
            Dim blnAdvAttach As Boolean = False
            Dim objTitleCtrl As Entity.Control.clsControl = Nothing

            '念のためコントロールにタイトルIDがセットされているか確認
            'タイトル用のコントロールを取得
            Dim pquaryCtrl As IEnumerable(Of Entity.Control.clsControl) = From p In Me.paobjControl(True) Where p.pstrCtrlKeyID = mobjForm.pstrSetTitle
            objTitleCtrl = pquaryCtrl.ToArray()(0)
            'タイトル用のコントロールがAdvCheck,AdvTextNumeric,AdvLabelCalc,AdvInputDate,AdvAttachFileであった場合
            Select Case objTitleCtrl.pshtType
                Case enumControlType.TextBoxControl
                    Dim objCtrl As Entity.Control.clsCtrlTextBox = CType(objTitleCtrl.pobjCtrl, Entity.Control.clsCtrlTextBox)
                    ' A text box is treated like a calculation label only when pshtGenre is 1;
                    ' other text boxes fall through to the plain .value form.
                    If objCtrl.pshtGenre = 1 Then
                        blnAdvLabelCalc = True
                    End If
                Case enumControlType.CheckBoxControl
                    blnAdvCheck = True
                Case enumControlType.CalcControl, _
                    enumControlType.RouteControl, _
                        enumControlType.DetailCalc, _
                        enumControlType.DetailSum
                    blnAdvLabelCalc = True
                Case enumControlType.DateControl
                    blnAdvDate = True
                Case enumControlType.DMAttribute
                    blnAdvAttach = True
            End Select

            'チェックボックスの場合
            If blnAdvCheck = True Then
                ' A checkbox contributes its value only when checked. For example, ID chk1 gives
                ' Iif(chk1.checked = True, chk1.value, "").
                vstrLine = Replace(vstrLine, "[@SET-TITLE@]", "Iif(" & objTitleCtrl.pobjCtrl.pstrID & ".checked = True, " & objTitleCtrl.pobjCtrl.pstrID & ".value, """")")
                'ラベル計算の場合
            ElseIf blnAdvLabelCalc = True Then
                ' Calculated values fall back to the text 0 when empty. For example, ID calc1
                ' gives IIf(String.IsNullOrEmpty(calc1.value), "0", calc1.value).
                vstrLine = Replace(vstrLine, "[@SET-TITLE@]", "IIf(String.IsNullOrEmpty(" & objTitleCtrl.pobjCtrl.pstrID & ".value), ""0"", " & objTitleCtrl.pobjCtrl.pstrID & ".value)")

                '日付の計算の場合
            ElseIf blnAdvDate = True Then
                ' Date controls are read from their companion field named with the _result suffix,
                ' not from the control itself.
                vstrLine = Replace(vstrLine, "[@SET-TITLE@]", objTitleCtrl.pobjCtrl.pstrID & "_result.value")

                '添付資料の場合
            ElseIf blnAdvAttach = True Then
                ' DMAttribute controls cannot supply a title, so the marker becomes the empty
                ' literal.
                vstrLine = Replace(vstrLine, "[@SET-TITLE@]", WFS_STR_NULL_SET)

                'その他
            Else
                ' Every other control type uses its .value directly.
                vstrLine = Replace(vstrLine, "[@SET-TITLE@]", objTitleCtrl.pobjCtrl.pstrID & ".value")
            End If
        End If

        Return vstrLine

    End Function
#End Region

#Region "採番ユーザーリストSET文作成"
    ''' =========================================================================
    ''' <summary>
    ''' 採番ユーザーリスト用SET作成
    ''' </summary>
    ''' =========================================================================
    Public Function mSetUserListOutputAsp(ByVal vstrLine As String, ByVal vintNumber As Integer, ByVal vstrRemoveKey As String) As String
        ' A vintNumber outside 1 to 3 matches no case, so strSetUserList stays Nothing before it
        ' reaches mConvTitle.
        Dim strSetUserList As String = Nothing

        '不要なキーを削除
        If Not String.IsNullOrEmpty(vstrRemoveKey) Then
            vstrLine = vstrLine.Replace(vstrRemoveKey, "")
        End If

        Select Case vintNumber
            Case 1
                strSetUserList = mobjForm.pstrSetUserList1
            Case 2
                strSetUserList = mobjForm.pstrSetUserList2
            Case 3
                strSetUserList = mobjForm.pstrSetUserList3
        End Select

        'タイトルセット用コントロール存在チェック
        If IsNothing(mConvTitle(strSetUserList, mobjForm)) = True Then
            ' The marker is built from the number, so vintNumber 2 targets [@USERLIST2@]. The rest
            ' of the method mirrors mSetTitleOutputAsp, with the form's user-list setting in place
            ' of the title setting.
            vstrLine = Replace(vstrLine, "[@USERLIST" & vintNumber.ToString() & "@]", WFS_STR_NULL_SET)

            'タイトルセット用コントロールがない場合は、NULLをセット(タイトルセット無しの場合)
        ElseIf InStr(strSetUserList, "なし") > 0 Then
            vstrLine = Replace(vstrLine, "[@USERLIST" & vintNumber.ToString() & "@]", WFS_STR_NULL_SET)
        Else
            Dim blnAdvCheck As Boolean = False
            Dim blnAdvTextNumeric As Boolean = False
            Dim blnAdvLabelCalc As Boolean = False
            Dim blnAdvDate As Boolean = False
            Dim blnAdvAttach As Boolean = False
            Dim objUserListCtrl As Entity.Control.clsControl = Nothing

            '念のためコントロールにタイトルIDがセットされているか確認
            'タイトル用のコントロールを取得
            Dim pquaryCtrl As IEnumerable(Of Entity.Control.clsControl) = From p In Me.paobjControl(True) Where p.pstrCtrlKeyID = strSetUserList
            ' Throws when no control has the configured key ID, the same as the title lookup.
            objUserListCtrl = pquaryCtrl.ToArray()(0)

            'タイトル用のコントロールがAdvCheck,AdvTextNumeric,AdvLabelCalc,AdvInputDate,AdvAttachFileであった場合
            Select Case objUserListCtrl.pshtType
                Case enumControlType.TextBoxControl
                    Dim objCtrl As Entity.Control.clsCtrlTextBox = CType(objUserListCtrl.pobjCtrl, Entity.Control.clsCtrlTextBox)
                    If objCtrl.pshtGenre = 1 Then
                        blnAdvLabelCalc = True
                    End If
                Case enumControlType.CheckBoxControl
                    blnAdvCheck = True
                Case enumControlType.CalcControl, _
            enumControlType.RouteControl, _
                enumControlType.DetailCalc, _
                enumControlType.DetailSum
                    blnAdvLabelCalc = True
                Case enumControlType.DateControl
                    blnAdvDate = True
                Case enumControlType.DMAttribute
                    blnAdvAttach = True
            End Select

            'チェックボックスの場合
            If blnAdvCheck = True Then
                vstrLine = Replace(vstrLine, "[@USERLIST" & vintNumber.ToString() & "@]", "Iif(" & objUserListCtrl.pobjCtrl.pstrID & ".checked = True, " & objUserListCtrl.pobjCtrl.pstrID & ".value, """")")
                'ラベル計算の場合
            ElseIf blnAdvLabelCalc = True Then
                vstrLine = Replace(vstrLine, "[@USERLIST" & vintNumber.ToString() & "@]", "IIf(String.IsNullOrEmpty(" & objUserListCtrl.pobjCtrl.pstrID & ".value), ""0"", " & objUserListCtrl.pobjCtrl.pstrID & ".value)")

                '日付の計算の場合
            ElseIf blnAdvDate = True Then
                vstrLine = Replace(vstrLine, "[@USERLIST" & vintNumber.ToString() & "@]", objUserListCtrl.pobjCtrl.pstrID & "_result.value")

                '添付資料の場合
            ElseIf blnAdvAttach = True Then
                vstrLine = Replace(vstrLine, "[@USERLIST" & vintNumber.ToString() & "@]", WFS_STR_NULL_SET)

                'その他
            Else
                vstrLine = Replace(vstrLine, "[@USERLIST" & vintNumber.ToString() & "@]", objUserListCtrl.pobjCtrl.pstrID & ".value")
            End If
        End If

        Return vstrLine
    End Function
#End Region

#End Region

#Region "採番ユーザーリストが採番かどうかのチェック"

    ''' =========================================================================
    ''' <summary>
    ''' 採番ユーザーリストが採番かどうかのチェック
    ''' </summary>
    ''' =========================================================================
    Public Sub mIsSetSaibanUserList()
        ' Runs the same "is a control configured" checks as mSetUserListOutputAsp for each of the
        ' three user-list settings. A flag is set only when the matching control is a job-number
        ' control.
        For intCnt As Integer = 1 To 3
            Dim strUserList As String = Nothing
            Select Case intCnt
                Case 1
                    strUserList = mobjForm.pstrSetUserList1
                Case 2
                    strUserList = mobjForm.pstrSetUserList2
                Case 3
                    strUserList = mobjForm.pstrSetUserList3
            End Select

            Dim objUserListCtrl As Entity.Control.clsControl = Nothing
            ' InStr returns 0 when なし is absent, so the <= 0 test means the setting names a real
            ' control.
            If IsNothing(mConvTitle(strUserList, mobjForm)) = False Then
                If InStr(strUserList, "なし") <= 0 Then
                    '念のためコントロールにタイトルIDがセットされているか確認
                    'タイトル用のコントロールを取得
                    Dim pquaryCtrl As IEnumerable(Of Entity.Control.clsControl) = From p In Me.paobjControl(True) Where p.pstrCtrlKeyID = strUserList
                    ' An unmatched key throws here. mGenerateASPX catches that and returns its
                    ' message before any output is written.
                    objUserListCtrl = pquaryCtrl.ToArray()(0)

                    'タイトル用のコントロールが採番採番だった場合
                    If objUserListCtrl.pshtType = enumControlType.JobNoControl Then

                        Select Case intCnt
                            Case 1
                                ' Flags are never cleared, so a second call on the same instance
                                ' keeps earlier True values.
                                mblnSaibanUserlist1 = True
                            Case 2
                                mblnSaibanUserlist2 = True
                            Case 3
                                mblnSaibanUserlist3 = True
                        End Select

                    End If
                End If
            End If
        Next

    End Sub

#End Region

End Class
