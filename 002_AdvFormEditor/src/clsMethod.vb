' Provides shared helper routines for a form editor: filtering control arrays by control type,
' validation passes over the form being edited, generation of unused block names, and conversion
' between control titles and control keys. Most routines read shared state such as pobjAdvForm,
' pobjConditionList, pobjBranchList, pobjAdvSelect and pobjAdvToolCommon rather than taking the
' form as a parameter. The validation routines take a StringBuilder and append one Japanese
' message line per problem, so a caller can run several in sequence and treat an empty result as a
' pass. Many come in pairs: the ...Check and ...Convert routines only test that stored keys parse
' as Int32, while the ...Exist routines resolve those keys against the form's controls and test
' the referenced control's type. The folder checks also call a remote document-management service
' through clsVFLink and read its XML replies.
Imports afCommon, basAdvEditCommon
Imports AdvFormEditor.Entity.Base
Imports AdvFormEditor.Entity.Block
Imports AdvFormEditor.Entity.Control
Imports FENDADEX.EV.AF.Link
Imports FENDADEX.EV.Config

''' <summary>
''' Holds only Shared members and declares no fields of its own, so every result depends on the
''' arguments plus the shared editor state named in the methods; nothing here needs an instance.
''' </summary>
Public Class clsMethod


    ''' <summary>
    ''' 指定されたタイプを持つコントロールを除外する
    ''' </summary>
    ''' <param name="vaobjCtrlList"></param>
    ''' <param name="venumType1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RemoveControl(ByVal vaobjCtrlList() As clsControl, ByVal venumType1 As basAdvEditCommon.enumControlType) As clsControl()
        ' Filters on pshtType and materialises the result with ToArray, so the caller gets a new
        ' array in the input's order. An empty input gives an empty array, while a Nothing array
        ' makes the LINQ Where call throw ArgumentNullException.
        Dim ret As IEnumerable(Of clsControl)
        ret = vaobjCtrlList.Where(Function(p As clsControl) p.pshtType <> venumType1)
        Return ret.ToArray
    End Function

    ''' <summary>
    ''' 指定されたタイプを持つコントロールを除外する
    ''' </summary>
    ''' <param name="vaobjCtrlList"></param>
    ''' <param name="venumType1"></param>
    ''' <param name="venumType2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RemoveControl(ByVal vaobjCtrlList() As clsControl, ByVal venumType1 As basAdvEditCommon.enumControlType, ByVal venumType2 As basAdvEditCommon.enumControlType) As clsControl()
        Dim ret As IEnumerable(Of clsControl)
        ' Each wider overload adds one more inequality to the same predicate. And evaluates every
        ' comparison, which costs nothing here because they are plain enum comparisons. Example:
        ' removing Label and Dummy from [TextBox, Label, Dummy] leaves [TextBox].
        ret = vaobjCtrlList.Where(Function(p As clsControl) p.pshtType <> venumType1 And p.pshtType <> venumType2)
        Return ret.ToArray
    End Function

    ''' <summary>
    ''' 指定されたタイプを持つコントロールを除外する
    ''' </summary>
    ''' <param name="vaobjCtrlList"></param>
    ''' <param name="venumType1"></param>
    ''' <param name="venumType2"></param>
    ''' <param name="venumType3"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RemoveControl(ByVal vaobjCtrlList() As clsControl, ByVal venumType1 As basAdvEditCommon.enumControlType,
    ByVal venumType2 As basAdvEditCommon.enumControlType, ByVal venumType3 As basAdvEditCommon.enumControlType) As clsControl()
        Dim ret As IEnumerable(Of clsControl)
        ' Three-type form; CheckCtrlTitle, mConvID and mConvTitle use the two-type form, while
        ' this one serves callers that need one more exclusion.
        ret = vaobjCtrlList.Where(Function(p As clsControl) p.pshtType <> venumType1 And p.pshtType <> venumType2 And p.pshtType <> venumType3)
        Return ret.ToArray
    End Function


    ''' <summary>
    ''' 指定されたタイプを持つコントロールを除外する
    ''' </summary>
    ''' <param name="vaobjCtrlList"></param>
    ''' <param name="venumType1"></param>
    ''' <param name="venumType2"></param>
    ''' <param name="venumType3"></param>
    ''' <param name="venumType4"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RemoveControl(ByVal vaobjCtrlList() As clsControl, ByVal venumType1 As basAdvEditCommon.enumControlType,
    ByVal venumType2 As basAdvEditCommon.enumControlType, ByVal venumType3 As basAdvEditCommon.enumControlType, ByVal venumType4 As basAdvEditCommon.enumControlType) As clsControl()
        Dim ret As IEnumerable(Of clsControl)
        ' Four-type form; pSetNotRadioItemTitle uses it to drop reference, label, dummy and
        ' radio-button controls before collecting titles.
        ret = vaobjCtrlList.Where(Function(p As clsControl) p.pshtType <> venumType1 And p.pshtType <> venumType2 And p.pshtType <> venumType3 And p.pshtType <> venumType4)
        Return ret.ToArray
    End Function


    ''' <summary>
    ''' 指定されたタイプを持つコントロールを除外する
    ''' </summary>
    ''' <param name="vaobjCtrlList"></param>
    ''' <param name="venumType1"></param>
    ''' <param name="venumType2"></param>
    ''' <param name="venumType3"></param>
    ''' <param name="venumType4"></param>
    ''' <param name="venumType5"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function RemoveControl(ByVal vaobjCtrlList() As clsControl, ByVal venumType1 As basAdvEditCommon.enumControlType,
    ByVal venumType2 As basAdvEditCommon.enumControlType, ByVal venumType3 As basAdvEditCommon.enumControlType,
    ByVal venumType4 As basAdvEditCommon.enumControlType, ByVal venumType5 As basAdvEditCommon.enumControlType) As clsControl()
        Dim ret As IEnumerable(Of clsControl)
        ' Widest overload; pSetNotRadioJobNoItemTitle relies on it to drop reference, label,
        ' dummy, job-number and radio-button controls in one pass.
        ret = vaobjCtrlList.Where(Function(p As clsControl) p.pshtType <> venumType1 And p.pshtType <> venumType2 And p.pshtType <> venumType3 And p.pshtType <> venumType4 And p.pshtType <> venumType5)
        Return ret.ToArray
    End Function


    ''' <summary>
    ''' 指定されたタイプのコントロールを取得する
    ''' </summary>
    ''' <param name="vaobjCtrlList"></param>
    ''' <param name="venumType1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetControl(ByVal vaobjCtrlList() As clsControl, ByVal venumType1 As basAdvEditCommon.enumControlType) As clsControl()
        Dim ret As IEnumerable(Of clsControl)
        ' Inverse of RemoveControl: keeps only controls of the given type, in input order.
        ' mControlExist and GetControlListText build on this one-type form.
        ret = vaobjCtrlList.Where(Function(p As clsControl) p.pshtType = venumType1)
        Return ret.ToArray
    End Function


    ''' <summary>
    ''' 指定されたタイプのコントロールを取得する
    ''' </summary>
    ''' <param name="vaobjCtrlList"></param>
    ''' <param name="venumType1"></param>
    ''' <param name="venumType2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetControl(ByVal vaobjCtrlList() As clsControl, ByVal venumType1 As basAdvEditCommon.enumControlType,
    ByVal venumType2 As basAdvEditCommon.enumControlType) As clsControl()
        Dim ret As IEnumerable(Of clsControl)
        ' Or joins the alternatives, so a control is kept when it matches either type; passing the
        ' same type twice behaves like the one-type overload.
        ret = vaobjCtrlList.Where(Function(p As clsControl) p.pshtType = venumType1 Or p.pshtType = venumType2)
        Return ret.ToArray
    End Function


    ''' <summary>
    ''' 指定されたタイプのコントロールを取得する
    ''' </summary>
    ''' <param name="vaobjCtrlList"></param>
    ''' <param name="venumType1"></param>
    ''' <param name="venumType2"></param>
    ''' <param name="venumType3"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetControl(ByVal vaobjCtrlList() As clsControl, ByVal venumType1 As basAdvEditCommon.enumControlType,
    ByVal venumType2 As basAdvEditCommon.enumControlType, ByVal venumType3 As basAdvEditCommon.enumControlType) As clsControl()
        Dim ret As IEnumerable(Of clsControl)
        ' Three-way Or of the same kind; the result is again a fresh array, empty when nothing
        ' matches.
        ret = vaobjCtrlList.Where(Function(p As clsControl) p.pshtType = venumType1 Or p.pshtType = venumType2 Or p.pshtType = venumType3)
        Return ret.ToArray
    End Function


    ''' <summary>
    ''' Reports every control whose pstrCtrlKeyID is shared with at least one other control. Because
    ''' the outer loop visits each member of a duplicate group and each visit lists the whole group,
    ''' two controls with key 5 produce four lines: each control is listed twice.
    ''' </summary>
    Public Shared Sub mCheckControlIDDuplication(ByRef rstrText As System.Text.StringBuilder)
        Dim aobjControl() As clsControl
        ' Without a loaded form there is nothing to check, so rstrText is left untouched and the
        ' caller sees this check as passed.
        If pobjAdvForm Is Nothing = True Then Exit Sub

        aobjControl = pobjAdvForm.GetControls(True)

        Dim iDupCount As Integer

        For Each MobjControl In aobjControl

            ' VB string equality treats Nothing as an empty string, so controls with no key and
            ' controls with an empty key are counted as one group.
            iDupCount = aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = MobjControl.pstrCtrlKeyID).Count

            If iDupCount > 1 Then
                ' 複数見つかった場合 見つかったコントロールが重複してる
                Dim aobjSameIDControl() As clsControl
                ' The group is rebuilt so that each duplicate's title can be written next to the
                ' shared key.
                aobjSameIDControl = aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = MobjControl.pstrCtrlKeyID).ToArray
                For Each MobjDupControl In aobjSameIDControl
                    rstrText.AppendLine(String.Format("キー「{0}」見出し「{1}」が重複しています。", MobjDupControl.pstrCtrlKeyID, MobjDupControl.pobjCtrl.pstrTitle))
                Next

            End If
        Next

    End Sub


    ''' <summary>
    ''' コントロールIDが数値型に変換可能かどうかチェック
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub mCheckControlIDConvert(ByRef rstrText As System.Text.StringBuilder)
        Dim aobjControl() As clsControl
        If pobjAdvForm Is Nothing = True Then Exit Sub
        ' Unlike the type-specific checks below, the ID checks work on GetControls(True).
        aobjControl = pobjAdvForm.GetControls(True)

        Dim MobjCtrl As clsControl
        ' The literal 0 only receives the parsed value; only the Boolean result matters. Empty or
        ' Nothing keys and values beyond Int32 range fail: '12' passes, while 'A1' or
        ' '99999999999' is reported.
        Dim chk = From MObjControl In aobjControl Where Integer.TryParse(MObjControl.pstrCtrlKeyID, 0) = False

        For Each MobjCtrl In chk.ToArray
            rstrText.AppendLine(String.Format("{0}がコントロールIDとして不正です。", MobjCtrl.pstrCtrlKeyID))
        Next
    End Sub


    ''' <summary>
    ''' Checks the form's subject setting and its three user-defined item settings, each of which
    ''' holds a control key. The text 'なし（フォーム名）' for the subject and 'なし' for the user items mean
    ''' no control is chosen, and such values are skipped, as are empty ones.
    ''' </summary>
    Public Shared Sub mCheckTitleUserListControlIDConvert(ByRef rstrText As System.Text.StringBuilder)
        Dim aobjControl() As clsControl
        If pobjAdvForm Is Nothing = True Then Exit Sub
        aobjControl = pobjAdvForm.GetControls(True)
        Dim iTemp As Integer
        If String.IsNullOrEmpty(pobjAdvForm.pstrSetTitle) = False AndAlso pobjAdvForm.pstrSetTitle <> "なし（フォーム名）" Then
            iTemp = 0
            ' Only the numeric shape is tested here; whether a control with that key is on the
            ' form is left to mCheckTitleUserListControlIDExist.
            If Integer.TryParse(pobjAdvForm.pstrSetTitle, iTemp) = False Then
                rstrText.AppendLine(String.Format("件名に設定された{0}がフォーム上に存在しません", pobjAdvForm.pstrSetTitle))
            End If
        End If
        If String.IsNullOrEmpty(pobjAdvForm.pstrSetUserList1) = False _
        AndAlso pobjAdvForm.pstrSetUserList1 <> "なし" Then
            iTemp = 0
            ' Same rule for the first user-defined item; iTemp is reset before each parse but its
            ' value is never read afterwards.
            If Integer.TryParse(pobjAdvForm.pstrSetUserList1, iTemp) = False Then
                rstrText.AppendLine(String.Format("ユーザー定義項目１に設定された{0}がフォーム上に存在しません", pobjAdvForm.pstrSetUserList1))
            End If
        End If
        If String.IsNullOrEmpty(pobjAdvForm.pstrSetUserList2) = False _
        AndAlso pobjAdvForm.pstrSetUserList2 <> "なし" Then
            iTemp = 0
            If Integer.TryParse(pobjAdvForm.pstrSetUserList2, iTemp) = False Then
                rstrText.AppendLine(String.Format("ユーザー定義項目２に設定された{0}がフォーム上に存在しません", pobjAdvForm.pstrSetUserList2))
            End If
        End If
        If String.IsNullOrEmpty(pobjAdvForm.pstrSetUserList3) = False _
        AndAlso pobjAdvForm.pstrSetUserList3 <> "なし" Then
            iTemp = 0
            If Integer.TryParse(pobjAdvForm.pstrSetUserList3, iTemp) = False Then
                rstrText.AppendLine(String.Format("ユーザー定義項目３に設定された{0}がフォーム上に存在しません", pobjAdvForm.pstrSetUserList3))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Validates the key format of every stage condition in the shared pobjConditionList; the
    ''' form's control list is fetched but the test needs only the stored strings.
    ''' </summary>
    Public Shared Sub mCheckStageConditionCtrlIDCheck(ByRef rstrText As System.Text.StringBuilder)
        Dim aobjControl() As clsControl
        If pobjAdvForm Is Nothing = True Then Exit Sub
        aobjControl = pobjAdvForm.GetControls(True)

        ' A Nothing condition list means no stage conditions are defined, and nothing is reported.
        If pobjConditionList Is Nothing = False Then
            Dim iTemp As Integer

            ' Each condition is checked on its own, so one bad entry adds one line and does not
            ' stop the rest.
            For Each MobjStageData In pobjConditionList


                'ステージ条件のコントロールID確認
                iTemp = 0

                ' pstrCtrlName is a key, or group key, comma, radio key; each part must parse as Int32.
                If MobjStageData.pstrCtrlName Is Nothing OrElse MobjStageData.pstrCtrlName.Split(","c).Any(Function(s As String) Integer.TryParse(s, iTemp) = False) Then
                    rstrText.AppendLine(String.Format("ステージ条件に設定された{0}のコントロールIDが不正です。", MobjStageData.pstrCtrlName))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Walks a two-level structure: each branch key owns an array paobjBranchData, and the whole
    ''' pstrCtrlName of every entry must parse as Int32. This check does not split on commas, so a
    ''' value shaped like '12,3' is reported here.
    ''' </summary>
    Public Shared Sub mCheckBranchDataCtrlIDCheck(ByRef rstrText As System.Text.StringBuilder)
        Dim aobjControl() As clsControl
        If pobjAdvForm Is Nothing = True Then Exit Sub
        aobjControl = pobjAdvForm.GetControls(True)
        If pobjBranchList Is Nothing = False Then
            Dim iTemp As Integer
            For Each MobjBranchKeyData In pobjBranchList
                For Each MobjBranchData In MobjBranchKeyData.paobjBranchData
                    iTemp = 0
                    ' Nothing or empty names fail TryParse and are reported with the name shown
                    ' blank.
                    If Integer.TryParse(MobjBranchData.pstrCtrlName, iTemp) = False Then
                        rstrText.AppendLine(String.Format("ルート分岐に設定された{0}のコントロールIDが不正です。", MobjBranchData.pstrCtrlName))
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' 計算コントロールのID入力チェック
    ''' </summary>
    ''' <param name="rstrText"></param>
    ''' <remarks></remarks>
    Public Shared Sub mCheckCalcSettingCtrlIDCheck(ByRef rstrText As System.Text.StringBuilder)
        ' Checks the key references stored in calculation controls; only controls whose pshtType
        ' is CalcControl are examined.
        Dim aobjControl() As clsControl
        If pobjAdvForm Is Nothing = True Then Exit Sub
        aobjControl = pobjAdvForm.GetControls(False)

        Dim ctrlList = From MobjControl In pobjAdvForm.GetControls(False)
                       Where MobjControl.pshtType = enumControlType.CalcControl
        Dim strFormula As String
        Dim MCtrlCalc As clsCtrlCalc
        For Each MobjControl In ctrlList.ToArray
            ' CType assumes every CalcControl entry carries a clsCtrlCalc and throws
            ' InvalidCastException otherwise.
            MCtrlCalc = CType(MobjControl.pobjCtrl, clsCtrlCalc)
            ' The calc object's own pshtType selects the mode: Arithmetic formulas are arrays of
            ' tokens, DetailCalc names one source control in pstrDetailCtrl, and any other mode is
            ' not checked.
            Select Case MCtrlCalc.pshtType
                Case basGeneClass.enumCalcType.Arithmetic
                    ' Continue For moves on to the next control when no formula is stored, so a
                    ' formula-less arithmetic control passes this check;
                    ' mCheckCalcSettingCtrlIDExist reports it.
                    If MCtrlCalc.pstrCalcMethod Is Nothing = True Then Continue For
                    For Each strFormula In MCtrlCalc.pstrCalcMethod
                        If strFormula.IndexOf("<") <> -1 Then
                            Dim strKeyID As String
                            Dim iKeyID As Integer
                            ' A token containing '<' is read as a control reference '<id>', and
                            ' the ID is taken from index 1 up to the first '>'. Example: '<12>'
                            ' has '>' at index 3, so Substring(1, 2) yields '12'. Operator tokens
                            ' without '<' are skipped.
                            strKeyID = strFormula.Substring(1, strFormula.IndexOf(">") - 1) 'コントロールID
                            iKeyID = 0
                            If Integer.TryParse(strKeyID, iKeyID) = False Then
                                ' One line is appended per bad token, so a formula with two bad
                                ' references repeats the same title twice.
                                rstrText.AppendLine(String.Format("計算コントロール{0}に設定された計算式のIDが不正です。", MCtrlCalc.pstrTitle))
                            End If
                        End If
                    Next
                Case basGeneClass.enumCalcType.DetailCalc
                    Dim strKeyID As String
                    Dim iKeyID As Integer
                    strKeyID = MCtrlCalc.pstrDetailCtrl 'コントロールID
                    iKeyID = 0
                    ' A Nothing or empty pstrDetailCtrl fails TryParse and is reported like any
                    ' non-numeric ID.
                    If Integer.TryParse(strKeyID, iKeyID) = False Then
                        rstrText.AppendLine(String.Format("計算コントロール{0}に設定された明細集計のIDが不正です。", MCtrlCalc.pstrTitle))
                    End If
            End Select
        Next

    End Sub

    ''' <summary>
    ''' 小計コントロールのID入力チェック
    ''' </summary>
    ''' <param name="rstrText"></param>
    ''' <remarks></remarks>
    Public Shared Sub mCheckDetailCalcSettingCtrlIDCheck(ByRef rstrText As System.Text.StringBuilder)

        ' Applies to subtotal (DetailCalc) controls the same token scan used for arithmetic
        ' formulas above.
        Dim aobjControl() As clsControl
        If pobjAdvForm Is Nothing = True Then Exit Sub
        aobjControl = pobjAdvForm.GetControls(False)

        Dim ctrlList = From MobjControl In pobjAdvForm.GetControls(False)
                       Where MobjControl.pshtType = enumControlType.DetailCalc
        Dim strFormula As String
        Dim MCtrlDetailCalc As clsCtrlDetailCalc
        For Each MobjControl In ctrlList.ToArray
            MCtrlDetailCalc = CType(MobjControl.pobjCtrl, clsCtrlDetailCalc)

            ' A Nothing formula array is skipped silently here; mCheckDetailCalcSettingCtrlIDExist
            ' reports it as missing.
            If MCtrlDetailCalc.pstrCalcMethod Is Nothing = False Then
                For Each strFormula In MCtrlDetailCalc.pstrCalcMethod
                    If strFormula.IndexOf("<") <> -1 Then
                        Dim strKeyID As String
                        Dim iKeyID As Integer
                        ' Same '<id>' extraction as the arithmetic case: '<7>' yields '7'.
                        strKeyID = strFormula.Substring(1, strFormula.IndexOf(">") - 1) 'コントロールID
                        iKeyID = 0
                        If Integer.TryParse(strKeyID, iKeyID) = False Then
                            rstrText.AppendLine(String.Format("小計コントロール{0}に設定された計算式のIDが不正です。", MCtrlDetailCalc.pstrTitle))
                        End If
                    End If
                Next
            End If

        Next

    End Sub


    ''' <summary>
    ''' 合計コントロールのID入力チェック
    ''' </summary>
    ''' <param name="rstrText"></param>
    ''' <remarks></remarks>
    Public Shared Sub mCheckDetailCalcSumSettingCtrlIDCheck(ByRef rstrText As System.Text.StringBuilder)

        ' Checks the column key stored in each sum (DetailSum) control.
        Dim aobjControl() As clsControl
        If pobjAdvForm Is Nothing = True Then Exit Sub
        aobjControl = pobjAdvForm.GetControls(False)

        Dim ctrlList = From MobjControl In pobjAdvForm.GetControls(False)
                       Where MobjControl.pshtType = enumControlType.DetailSum

        Dim MCtrlDetailTally As clsCtrlDetailTally
        For Each MobjControl In ctrlList.ToArray
            MCtrlDetailTally = CType(MobjControl.pobjCtrl, clsCtrlDetailTally)
            ' An empty column is allowed here and skipped; only a key that is set but not numeric
            ' is reported.
            If String.IsNullOrEmpty(MCtrlDetailTally.pstrSumColumn) = False Then
                Dim strKeyID As String
                Dim iKeyID As Integer
                strKeyID = MCtrlDetailTally.pstrSumColumn
                iKeyID = 0

                If Integer.TryParse(strKeyID, iKeyID) = False Then
                    rstrText.AppendLine(String.Format("合計{0}に設定されたコントロールIDが不正です", MCtrlDetailTally.pstrTitle))
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' 乗換案内のID入力チェック
    ''' </summary>
    ''' <param name="rstrText"></param>
    ''' <remarks></remarks>
    Public Shared Sub mCheckRouteFinderCtrlIDCheck(ByRef rstrText As System.Text.StringBuilder)

        ' Both endpoints of each route-finder control must hold numeric keys.
        Dim aobjControl() As clsControl
        If pobjAdvForm Is Nothing = True Then Exit Sub
        aobjControl = pobjAdvForm.GetControls(False)

        Dim ctrlList = From MobjControl In pobjAdvForm.GetControls(False)
                       Where MobjControl.pshtType = enumControlType.RouteControl
        Dim MCtrlRouteFinder As clsCtrlRouteFinder

        For Each MobjControl In ctrlList.ToArray

            MCtrlRouteFinder = CType(MobjControl.pobjCtrl, clsCtrlRouteFinder)

            'コントロールID
            Dim strKeyID As String
            Dim iKeyID As Integer
            strKeyID = MCtrlRouteFinder.pstrTargetFore
            iKeyID = 0
            ' There is no empty-value skip, unlike the sum check, so an unset departure or arrival
            ' is reported as an invalid ID.
            If Integer.TryParse(strKeyID, iKeyID) = False Then
                rstrText.AppendLine(String.Format("乗換案内コントロール{0}の出発駅に設定されたコントロールIDが不正です", MCtrlRouteFinder.pstrTitle))
            End If

            'コントロールID
            strKeyID = MCtrlRouteFinder.pstrTargetBack
            iKeyID = 0
            If Integer.TryParse(strKeyID, iKeyID) = False Then
                rstrText.AppendLine(String.Format("乗換案内コントロール{0}の到着駅に設定されたコントロールIDが不正です", MCtrlRouteFinder.pstrTitle))
            End If


        Next

    End Sub


    ''' <summary>
    ''' Companion of the numeric check: each setting that is not the 'none' text must equal the
    ''' pstrCtrlKeyID of some control from GetControls(True). There is no Nothing guard on
    ''' pobjAdvForm here, so a form must be loaded before this is called.
    ''' </summary>
    Public Shared Sub mCheckTitleUserListControlIDExist(ByRef rstrText As System.Text.StringBuilder)
        Dim aobjControl() As clsControl
        aobjControl = pobjAdvForm.GetControls(True)

        If String.IsNullOrEmpty(pobjAdvForm.pstrSetTitle) = False AndAlso pobjAdvForm.pstrSetTitle <> "なし（フォーム名）" Then
            ' Any stops at the first match, so duplicate keys do not change the result; duplicates
            ' are reported separately by mCheckControlIDDuplication.
            If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = pobjAdvForm.pstrSetTitle).Any = False Then
                rstrText.AppendLine("件名に設定されたコントロールがフォーム上に存在しません")
            End If
        End If


        If String.IsNullOrEmpty(pobjAdvForm.pstrSetUserList1) = False _
        AndAlso pobjAdvForm.pstrSetUserList1 <> "なし" Then
            If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = pobjAdvForm.pstrSetUserList1).Any = False Then
                rstrText.AppendLine("ユーザー定義項目１に設定されたコントロールがフォーム上に存在しません")
            End If
        End If
        If String.IsNullOrEmpty(pobjAdvForm.pstrSetUserList2) = False _
        AndAlso pobjAdvForm.pstrSetUserList2 <> "なし" Then
            If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = pobjAdvForm.pstrSetUserList2).Any = False Then
                rstrText.AppendLine("ユーザー定義項目２に設定されたコントロールがフォーム上に存在しません")
            End If
        End If
        If String.IsNullOrEmpty(pobjAdvForm.pstrSetUserList3) = False _
        AndAlso pobjAdvForm.pstrSetUserList3 <> "なし" Then
            If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = pobjAdvForm.pstrSetUserList3).Any = False Then
                rstrText.AppendLine("ユーザー定義項目３に設定されたコントロールがフォーム上に存在しません")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Resolves each stage condition's pstrCtrlName against the form. A plain key must match a
    ''' control; a 'group,radio' key must match a control whose pobjCtrl is a clsCtrlRadioGroup
    ''' holding a radio with that pstrRadioKeyID. Messages name the condition by pstrKeyName rather
    ''' than by the raw key.
    ''' </summary>
    Public Shared Sub mCheckStageConditionCtrlIDExist(ByRef rstrText As System.Text.StringBuilder)
        Dim aobjControl() As clsControl
        aobjControl = pobjAdvForm.GetControls(True)

        If pobjConditionList Is Nothing = False Then
            For Each MobjStageData In pobjConditionList

                'ステージ条件のコントロールID確認
                If MobjStageData.pstrCtrlName.IndexOf(",") = -1 Then
                    'コントロールID（パターン１：コントロールIDのみ）
                    If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = MobjStageData.pstrCtrlName).Any = False Then
                        rstrText.AppendLine(String.Format("ステージ条件に設定された{0}のコントロールIDが見つかりません", MobjStageData.pstrKeyName))
                    End If
                Else
                    'コントロールID（パターン２：コントロールID+コンマ+ラジオボタンコントロールID）
                    Dim chkStrID() As String
                    ' Only parts 0 and 1 are read, so '12,3,9' is checked as group 12 with radio
                    ' 3.
                    chkStrID = MobjStageData.pstrCtrlName.Split(",") 'IDを構べる配列

                    If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = chkStrID(0)).Any = False Then
                        rstrText.AppendLine(String.Format("ステージ条件に設定された{0}のコントロールIDが見つかりません", MobjStageData.pstrKeyName))
                    Else
                        ' ToArray(0) takes the first control with the group key. The CType assumes
                        ' that control is a radio group and throws InvalidCastException when the
                        ' key belongs to another control type.
                        Dim MObjRG As clsControl = aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = chkStrID(0)).ToArray(0)
                        Dim MobjCtrlRG As clsCtrlRadioGroup
                        MobjCtrlRG = CType(MObjRG.pobjCtrl, clsCtrlRadioGroup)
                        ' Radios are matched by pstrRadioKeyID, the second half of the stored
                        ' value.
                        If MobjCtrlRG.pobjRadio.Where(Function(p As clsCtrlRadio) p.pstrRadioKeyID = chkStrID(1)).Any = False Then
                            rstrText.AppendLine(String.Format("ステージ条件に設定された{0}の要素が見つかりません", MobjStageData.pstrKeyName))
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Applies the same two-pattern resolution as the stage check to every entry under every branch
    ''' key. Messages use the owning key's pstrKeyName, so several failing entries under one key
    ''' repeat the same name.
    ''' </summary>
    Public Shared Sub mCheckBranchDataCtrlIDExist(ByRef rstrText As System.Text.StringBuilder)
        Dim aobjControl() As clsControl
        aobjControl = pobjAdvForm.GetControls(True)

        If pobjBranchList Is Nothing = False Then
            For Each MobjBranchKey In pobjBranchList
                For Each MobjBranchData In MobjBranchKey.paobjBranchData

                    'ルート分岐のコントロールID確認
                    If MobjBranchData.pstrCtrlName.IndexOf(",") = -1 Then
                        'コントロールID（パターン１：コントロールIDのみ）
                        If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = MobjBranchData.pstrCtrlName).Any = False Then
                            rstrText.AppendLine(String.Format("分岐条件に設定された{0}のコントロールIDが見つかりません", MobjBranchKey.pstrKeyName))
                        End If
                    Else
                        'コントロールID（パターン２：コントロールID+コンマ+ラジオボタンコントロールID）
                        Dim chkStrID() As String
                        chkStrID = MobjBranchData.pstrCtrlName.Split(",") 'IDを構べる配列

                        If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = chkStrID(0)).Any = False Then
                            rstrText.AppendLine(String.Format("分岐条件に設定された{0}のコントロールIDが見つかりません", MobjBranchKey.pstrKeyName))
                        Else
                            Dim MObjRG As clsControl = aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = chkStrID(0)).ToArray(0)
                            Dim MobjCtrlRG As clsCtrlRadioGroup
                            MobjCtrlRG = CType(MObjRG.pobjCtrl, clsCtrlRadioGroup)
                            If MobjCtrlRG.pobjRadio.Where(Function(p As clsCtrlRadio) p.pstrRadioKeyID = chkStrID(1)).Any = False Then
                                rstrText.AppendLine(String.Format("分岐条件に設定された{0}の要素が見つかりません", MobjBranchKey.pstrKeyName))
                            End If
                        End If
                    End If

                Next
            Next
        End If
    End Sub


    ''' <summary>
    ''' Resolves the references of calculation controls against GetControls(False) and checks that
    ''' each referenced control can supply a number.
    ''' </summary>
    Public Shared Sub mCheckCalcSettingCtrlIDExist(ByRef rstrText As System.Text.StringBuilder)

        Dim aobjControl() As clsControl
        aobjControl = pobjAdvForm.GetControls(False)


        Dim ctrlList = From MobjControl In pobjAdvForm.GetControls(False)
                       Where MobjControl.pshtType = enumControlType.CalcControl

        For Each MobjControl In ctrlList.ToArray

            Dim MCtrlCalc = CType(MobjControl.pobjCtrl, clsCtrlCalc)

            Select Case MCtrlCalc.pshtType

                Case basGeneClass.enumCalcType.Arithmetic

                    ' A Nothing formula array is an error in this check, unlike in
                    ' mCheckCalcSettingCtrlIDCheck, and it is reported in the Else branch below.
                    If MCtrlCalc.pstrCalcMethod Is Nothing = False Then

                        For Each strFormula In MCtrlCalc.pstrCalcMethod

                            If strFormula.IndexOf("<") <> -1 Then
                                '無ければエラーメッセージを格納
                                If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = strFormula.Substring(1, strFormula.IndexOf(">") - 1)).Any = False Then
                                    rstrText.AppendLine(String.Format("計算コントロール{0}に設定された計算式の一部が見つかりません", MCtrlCalc.pstrTitle))
                                Else
                                    'あればジャンル変更を確認 無ければなにもしない 配列の一番目を取得
                                    Dim mCalcTarget = aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = strFormula.Substring(1, strFormula.IndexOf(">") - 1))

                                    ' Count is positive here because Any has just succeeded; the
                                    ' first match alone decides the type test.
                                    If mCalcTarget.Count > 0 Then
                                        Dim MobjCalcTarget As clsControl = mCalcTarget.ToArray(0)
                                        Select Case MobjCalcTarget.pshtType
                                            ' Computed controls (calc, route finder, subtotal,
                                            ' sum) are accepted as numeric sources without further
                                            ' checks.
                                            Case enumControlType.CalcControl, enumControlType.RouteControl, enumControlType.DetailCalc, enumControlType.DetailSum
                                            ' A text box is accepted only when its pshtGenre is
                                            ' Number; any other genre gets the 'formula changed'
                                            ' message. Control types not listed in this Select
                                            ' Case pass without a message.
                                            Case enumControlType.TextBoxControl
                                                Dim MCalcTarget2 As clsCtrlTextBox = CType(MobjCalcTarget.pobjCtrl, clsCtrlTextBox)
                                                If MCalcTarget2.pshtGenre <> enumTextBoxType.Number Then
                                                    rstrText.AppendLine(String.Format("計算コントロール{0}に設定された計算式が変更されています", MCtrlCalc.pstrTitle))
                                                End If

                                        End Select
                                    End If

                                End If

                            End If
                        Next
                    Else
                        rstrText.AppendLine(String.Format("計算コントロール{0}に計算式が設定されていません", MCtrlCalc.pstrTitle))
                    End If
                Case basGeneClass.enumCalcType.DetailCalc

                    ' pstrDetailCtrl must match a control key; the same numeric-source rule then
                    ' applies, reported with the sum-column wording.
                    If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = MCtrlCalc.pstrDetailCtrl).Any = False Then
                        rstrText.AppendLine(String.Format("計算コントロール{0}に設定された明細集計のIDが不正です", MCtrlCalc.pstrTitle))
                    Else
                        Dim mCalcTarget = aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = MCtrlCalc.pstrDetailCtrl)
                        If mCalcTarget.Count > 0 Then
                            Dim MobjCalcTarget As clsControl = mCalcTarget.ToArray(0)
                            Select Case MobjCalcTarget.pshtType
                                Case enumControlType.CalcControl, enumControlType.RouteControl, enumControlType.DetailCalc, enumControlType.DetailSum
                                Case enumControlType.TextBoxControl
                                    Dim MCalcTarget2 As clsCtrlTextBox = CType(MobjCalcTarget.pobjCtrl, clsCtrlTextBox)
                                    If MCalcTarget2.pshtGenre <> enumTextBoxType.Number Then
                                        rstrText.AppendLine(String.Format("合計{0}に設定された列が変更されています", MCtrlCalc.pstrTitle))
                                    End If
                            End Select
                        End If
                    End If

            End Select


        Next

    End Sub


    ''' <summary>
    ''' Subtotal counterpart of the calc existence check. A Nothing entry inside the formula array
    ''' is reported as 'no formula', once per such entry, and a Nothing array is reported once.
    ''' </summary>
    Public Shared Sub mCheckDetailCalcSettingCtrlIDExist(ByRef rstrText As System.Text.StringBuilder)
        Dim aobjControl() As clsControl
        aobjControl = pobjAdvForm.GetControls(False)

        Dim ctrlList = From MobjControl In pobjAdvForm.GetControls(False)
                       Where MobjControl.pshtType = enumControlType.DetailCalc

        For Each MobjControl In ctrlList.ToArray

            Dim MCtrlDetailCalc = CType(MobjControl.pobjCtrl, clsCtrlDetailCalc)


            If MCtrlDetailCalc.pstrCalcMethod Is Nothing = False Then

                For Each strFormula In MCtrlDetailCalc.pstrCalcMethod

                    ' The Nothing test comes first because IndexOf and Substring below would throw
                    ' on a Nothing token.
                    If strFormula Is Nothing = False Then
                        If strFormula.IndexOf("<") <> -1 Then
                            '無ければエラーメッセージを格納
                            If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = strFormula.Substring(1, strFormula.IndexOf(">") - 1)).Any = False Then
                                rstrText.AppendLine(String.Format("小計{0}に設定された計算式の一部が見つかりません", MCtrlDetailCalc.pstrTitle))
                            Else
                                'あればジャンルチェック 無ければなにもしない 配列の一番目を取得
                                Dim mCalcTarget = aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = strFormula.Substring(1, strFormula.IndexOf(">") - 1))
                                If mCalcTarget.Count > 0 Then
                                    Dim MobjCalcTarget As clsControl = mCalcTarget.ToArray(0)
                                    Select Case MobjCalcTarget.pshtType
                                        Case enumControlType.CalcControl, enumControlType.RouteControl, enumControlType.DetailCalc, enumControlType.DetailSum
                                        Case enumControlType.TextBoxControl
                                            Dim MCalcTarget2 As clsCtrlTextBox = CType(MobjCalcTarget.pobjCtrl, clsCtrlTextBox)
                                            If MCalcTarget2.pshtGenre <> enumTextBoxType.Number Then
                                                rstrText.AppendLine(String.Format("小計{0}に設定された計算式が変更されています", MCtrlDetailCalc.pstrTitle))
                                            End If
                                    End Select
                                End If

                            End If

                        End If
                    Else
                        rstrText.AppendLine(String.Format("小計{0}に計算式が設定されていません", MCtrlDetailCalc.pstrTitle))
                    End If
                Next
            Else
                rstrText.AppendLine(String.Format("小計{0}に計算式が設定されていません", MCtrlDetailCalc.pstrTitle))
            End If

        Next

    End Sub


    ''' <summary>
    ''' Sum counterpart: an empty pstrSumColumn is skipped; otherwise the column must resolve to a
    ''' control, and a text box used as the column must be of Number genre.
    ''' </summary>
    Public Shared Sub mCheckDetailCalcSumSettingCtrlIDExist(ByRef rstrText As System.Text.StringBuilder)


        Dim aobjControl() As clsControl
        aobjControl = pobjAdvForm.GetControls(False)

        Dim ctrlList = From MobjControl In pobjAdvForm.GetControls(False)
                       Where MobjControl.pshtType = enumControlType.DetailSum

        For Each MobjControl In ctrlList.ToArray

            ' CType assumes each DetailSum entry carries a clsCtrlDetailTally.
            Dim MCtrlDetailTally = CType(MobjControl.pobjCtrl, clsCtrlDetailTally)
            If String.IsNullOrEmpty(MCtrlDetailTally.pstrSumColumn) = False Then
                If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = MCtrlDetailTally.pstrSumColumn).Any = False Then
                    rstrText.AppendLine(String.Format("合計{0}に設定された列が見つかりません", MCtrlDetailTally.pstrTitle))
                Else
                    '以下ジャンルチェック
                    Dim mCalcTarget = aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = MCtrlDetailTally.pstrSumColumn)
                    If mCalcTarget.Count > 0 Then
                        Dim MobjCalcTarget As clsControl = mCalcTarget.ToArray(0)
                        Select Case MobjCalcTarget.pshtType
                            Case enumControlType.CalcControl, enumControlType.RouteControl, enumControlType.DetailCalc, enumControlType.DetailSum
                            Case enumControlType.TextBoxControl
                                Dim MCalcTarget2 As clsCtrlTextBox = CType(MobjCalcTarget.pobjCtrl, clsCtrlTextBox)
                                If MCalcTarget2.pshtGenre <> enumTextBoxType.Number Then
                                    rstrText.AppendLine(String.Format("合計{0}に設定された列が変更されています", MCtrlDetailTally.pstrTitle))
                                End If
                        End Select
                    End If
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Departure (pstrTargetFore) and arrival (pstrTargetBack) each go through three stages,
    ''' stopping at the first failure: the value is set, the key exists, and the control is a
    ''' suitable text box.
    ''' </summary>
    Public Shared Sub mCheckRouteFinderCtrlIDExist(ByRef rstrText As System.Text.StringBuilder)

        Dim aobjControl() As clsControl
        aobjControl = pobjAdvForm.GetControls(False)

        Dim ctrlList = From MobjControl In pobjAdvForm.GetControls(False)
                       Where MobjControl.pshtType = enumControlType.RouteControl
        Dim MCtrlRouteFinder As clsCtrlRouteFinder

        For Each MobjControl In ctrlList.ToArray

            MCtrlRouteFinder = CType(MobjControl.pobjCtrl, clsCtrlRouteFinder)

            If String.IsNullOrEmpty(MCtrlRouteFinder.pstrTargetFore) Then
                rstrText.AppendLine(String.Format("乗換案内コントロール{0}の出発駅にコントロールが設定されていません", MCtrlRouteFinder.pstrTitle))
            Else
                'コントロールIDの存在チェック
                If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = MCtrlRouteFinder.pstrTargetFore).Any = False Then
                    rstrText.AppendLine(String.Format("乗換案内コントロール{0}の出発駅に設定されたコントロールIDが見つかりません", MCtrlRouteFinder.pstrTitle))
                Else
                    '出発駅に設定されたコントロールがテキストボックスであるかをチェック
                    Dim ctrl = From chkCtrl In aobjControl
                               Where chkCtrl.pstrCtrlKeyID = MCtrlRouteFinder.pstrTargetFore _
                               And chkCtrl.pshtType = enumControlType.TextBoxControl

                    ' The query keeps only matches that are text boxes, so a key held by another
                    ' control type gives an empty set and the same message as an unsuitable text
                    ' box. A text box is suitable only with Character genre, ZenKaku character
                    ' kind and pblnIME True together; the three casts succeed because the query
                    ' has already filtered to TextBoxControl.
                    If ctrl.Where(Function(chkCtrl As clsControl) CType(chkCtrl.pobjCtrl, clsCtrlTextBox).pshtGenre = enumTextBoxType.Character _
                        And CType(chkCtrl.pobjCtrl, clsCtrlTextBox).pshtCharKind = enumCharKindType.ZenKaku _
                        And CType(chkCtrl.pobjCtrl, clsCtrlTextBox).pblnIME = True).Any = False Then

                        'かな漢字型以外のテキストボックスVer.1、2改訂
                        rstrText.AppendLine(String.Format("乗換案内コントロール{0}の出発駅に設定されたコントロールが文字型の全角文字列が許可されたテキストボックスではありません", MCtrlRouteFinder.pstrTitle))
                    End If
                End If
            End If

            ' Arrival is checked independently of departure, so one control can add up to three
            ' messages: one per endpoint and one for equal endpoints.
            If String.IsNullOrEmpty(MCtrlRouteFinder.pstrTargetBack) Then
                rstrText.AppendLine(String.Format("乗換案内コントロール{0}の到着駅にコントロールが設定されていません", MCtrlRouteFinder.pstrTitle))
            Else
                'コントロールIDの存在チェック
                If aobjControl.Where(Function(p As clsControl) p.pstrCtrlKeyID = MCtrlRouteFinder.pstrTargetBack).Any = False Then
                    rstrText.AppendLine(String.Format("乗換案内コントロール{0}の到着駅に設定されたコントロールが見つかりません", MCtrlRouteFinder.pstrTitle))
                Else
                    '到着駅に設定されたコントロールがテキストボックスであるかをチェック
                    Dim ctrl = From chkCtrl In aobjControl
                               Where chkCtrl.pstrCtrlKeyID = MCtrlRouteFinder.pstrTargetBack _
                               And chkCtrl.pshtType = enumControlType.TextBoxControl
                    If ctrl.Where(Function(chkCtrl As clsControl) CType(chkCtrl.pobjCtrl, clsCtrlTextBox).pshtGenre = enumTextBoxType.Character _
                        And CType(chkCtrl.pobjCtrl, clsCtrlTextBox).pshtCharKind = enumCharKindType.ZenKaku _
                        And CType(chkCtrl.pobjCtrl, clsCtrlTextBox).pblnIME = True).Any = False Then

                        'かな漢字型以外のテキストボックスVer.1、2改訂
                        rstrText.AppendLine(String.Format("乗換案内コントロール{0}の到着駅に設定されたコントロールが文字型の全角文字列が許可されたテキストボックスではありません", MCtrlRouteFinder.pstrTitle))
                    End If
                End If
            End If

            ' Compared only when departure is set. If both hold '15', this line is added on top of
            ' any messages from the endpoint checks above.
            If String.IsNullOrEmpty(MCtrlRouteFinder.pstrTargetFore) = False AndAlso MCtrlRouteFinder.pstrTargetFore = MCtrlRouteFinder.pstrTargetBack Then
                rstrText.AppendLine(String.Format("乗換案内コントロール{0}の出発駅・到着駅に設定されたコントロールが同一です", MCtrlRouteFinder.pstrTitle))
            End If

        Next

    End Sub


    ''' <summary>
    ''' ドロップダウンリストのDB設定の設定漏れがないかのチェック
    ''' </summary>
    ''' <param name="rstrText"></param>
    ''' <remarks></remarks>
    Public Shared Sub mCheckDropDownListCtrl(ByRef rstrText As System.Text.StringBuilder)

        ' Checks that each drop-down list has elements of its own unless it takes them from a
        ' master configuration.
        Dim aobjControl() As clsControl

        aobjControl = pobjAdvForm.GetControls(False)

        Dim ctrlList = From MobjControl In pobjAdvForm.GetControls(False)
                       Where MobjControl.pshtType = enumControlType.DropDownListControl
        Dim MCtrlDrop As clsCtrlDrop

        For Each MobjControl In ctrlList.ToArray

            MCtrlDrop = CType(MobjControl.pobjCtrl, clsCtrlDrop)

            ' Controls with pobjMasterConfig set are not checked, because their elements come from
            ' the master configuration.
            If MCtrlDrop.pobjMasterConfig Is Nothing = True Then
                If MCtrlDrop.pstrValue Is Nothing = False Then
                    If MCtrlDrop.pstrValue.Length > 0 Then
                        ' Only a single blank element is reported; a list such as ['', 'A'] passes
                        ' because its length is 2.
                        If MCtrlDrop.pstrValue.Length = 1 Then
                            If String.IsNullOrEmpty(MCtrlDrop.pstrValue(0)) Then
                                rstrText.AppendLine(String.Format("ドロップダウンリストコントロール{0}に設定されている要素が空白のみです", MCtrlDrop.pstrTitle))
                            End If
                        End If
                    Else
                        ' An empty array and a Nothing array give the same 'no elements' message.
                        rstrText.AppendLine(String.Format("ドロップダウンリストコントロール{0}に要素が設定されていません", MCtrlDrop.pstrTitle))
                    End If
                Else
                    rstrText.AppendLine(String.Format("ドロップダウンリストコントロール{0}に要素が設定されていません", MCtrlDrop.pstrTitle))
                End If
            End If

        Next

    End Sub


    ''' <summary>
    ''' マスタ参照の設定漏れがないかのチェック
    ''' </summary>
    ''' <param name="rstrText"></param>
    ''' <remarks></remarks>
    Public Shared Sub mCheckMasterReferCtrl(ByRef rstrText As System.Text.StringBuilder)

        Dim aobjControl() As clsControl

        aobjControl = pobjAdvForm.GetControls(False)

        Dim ctrlList = From MobjControl In pobjAdvForm.GetControls(False)
                       Where MobjControl.pshtType = enumControlType.MasterReferControl
        Dim MCtrlMasterRefer As clsCtrlMasterRefer

        For Each MobjControl In ctrlList.ToArray

            MCtrlMasterRefer = CType(MobjControl.pobjCtrl, clsCtrlMasterRefer)

            ' Only controls of type Other are checked, and only against the shared
            ' pobjMasterReferDBSetting.
            If MCtrlMasterRefer.penumMasterReferType = clsCtrlMasterRefer.enumMasterReferType.Other Then
                ' The setting is one shared value rather than one per control, so when it is
                ' Nothing every Other-type control gets its own message.
                If pobjMasterReferDBSetting Is Nothing = True Then
                    rstrText.AppendLine(String.Format("マスタ参照コントロール{0}の参照設定がされていません", MCtrlMasterRefer.pstrTitle))
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' 関連申請コントロールの設定漏れがないかのチェック
    ''' </summary>
    ''' <param name="rstrText"></param>
    ''' <remarks></remarks>
    Public Shared Sub mCheckReferenceCtrl(ByRef rstrText As System.Text.StringBuilder)

        Dim aobjControl() As clsControl

        aobjControl = pobjAdvForm.GetControls(False)

        Dim strErrorMsg As String = String.Empty

        Dim ctrlList = From MobjControl In pobjAdvForm.GetControls(False)
                       Where MobjControl.pshtType = enumControlType.ReferenceControl

        Dim MCtrlReference As clsCtrlReference

        For Each MobjControl In ctrlList.ToArray

            MCtrlReference = CType(MobjControl.pobjCtrl, clsCtrlReference)

            ' Only Appointed references name a specific form through pstrFormNo. strErrorMsg
            ' receives whatever detail mCheckFormExist supplies, but that detail is not added to
            ' rstrText.
            If MCtrlReference.pshtForm = enumReferenceFormType.Appointed Then
                If mCheckFormExist(MCtrlReference.pstrFormNo, strErrorMsg) = False Then
                    rstrText.AppendLine(String.Format("関連申請コントロール{0}の対象テキストボックスに設定されているフォームが取得できませんでした", MCtrlReference.pstrTitle))
                    ' Exit For stops after the first form that cannot be fetched, so one call adds
                    ' at most one such line even if several controls fail.
                    Exit For
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Runs only when pintVFLink is VFLink. A folder ID of 0 means no default folder, and then a
    ''' pshtDMDisplayForm of Display adds a fixed message. A non-zero ID is verified remotely by
    ''' mCheckFolder, whose message, if any, is appended.
    ''' </summary>
    Public Shared Sub mCheckDMSetting(ByRef rstrText As System.Text.StringBuilder)

        Dim strErrorMsg As String

        If pobjAdvForm.pintVFLink = enumVFLinkType.VFLink Then
            If pobjAdvForm.pintDMFolderId = 0 Then
                If pobjAdvForm.pshtDMDisplayForm = enumDispFormType.Display Then
                    rstrText.AppendLine("申請画面のDM連携入力域が非表示の場合は、登録先フォルダの初期値を設定してください")
                End If
            Else
                ' The Boolean tells mCheckFolder whether to also inspect the folder's input
                ' template for required attributes.
                mCheckFolder(pobjAdvForm.pintDMFolderId, _
                             pobjAdvForm.pshtDMDisplayForm = enumDispFormType.Display, _
                             strErrorMsg)
                If String.IsNullOrEmpty(strErrorMsg) = False Then
                    rstrText.AppendLine(strErrorMsg)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks the folder up on the document-management service and, when vblnDispFlag is set,
    ''' inspects its input template. The outcome is reported only through rstrErrorMsg, which is
    ''' assigned only on a failure path; when every step passes it keeps the caller's value.
    ''' </summary>
    Public Shared Sub mCheckFolder(ByVal vintFolderId As Integer, ByVal vblnDispFlag As Boolean, ByRef rstrErrorMsg As String)
        Try
            Dim strErrorMsg As String = String.Empty
            ' The stored password is decrypted with its salt on each call; a failure here falls
            ' into the Catch below.
            Dim strPassword As String = AesCrypt.Decrypt(pobjAdvToolCommon.DMPassword, pobjAdvToolCommon.DMSalt)
            Dim mobjVFLink As New clsVFLink(False)
            ' mInit gets the service URL and an OLE DB connection string built from the common
            ' connection define; the other two arguments are Nothing and False.
            mobjVFLink.mInit(pobjAdvToolCommon.DMURL,
                clsAdvDBColmn.mGetOleDBString(afCommon.AdvCommonDefine.ADV_STR_DBCONNECT), Nothing, False)

            Dim strResult As String = mobjVFLink.mGetFolders(
                "ID",
                "equal",
                vintFolderId.ToString,
                3,
                pobjAdvToolCommon.DMUser,
                strPassword,
                strErrorMsg)

            Dim xmlDoc As New Xml.XmlDataDocument
            ' The resolver is cleared before LoadXml so the parser does not fetch external
            ' resources named in the reply.
            xmlDoc.XmlResolver = Nothing

            xmlDoc.LoadXml(strResult)

            ' Matches any Folder descendant whose ID child equals the requested number. The ID
            ' comes from an Integer, so the quoted literal holds only digits and an optional minus
            ' sign.
            Dim xmlFolder As Xml.XmlNode =
                 xmlDoc.SelectSingleNode("descendant::Folder[ID='" & vintFolderId.ToString() & "']")
            If xmlFolder Is Nothing = True Then
                ' The fixed text is followed by whatever detail mGetFolders placed in strErrorMsg,
                ' which may be empty.
                rstrErrorMsg = "登録先フォルダが存在しません:" & strErrorMsg
                Exit Sub
            End If
            If vblnDispFlag Then

                ' Takes the first Templates node that has at least one Template child. When there
                ' is none, xmlTemps is Nothing, the loop below throws, and the Catch sets the
                ' generic folder error.
                Dim xmlTemps As Xml.XmlNode = xmlFolder.SelectSingleNode("descendant::Templates[Template]")
                Dim intTemp As Integer = 0
                Dim intTempID As Integer
                Dim strResultT As String

                ' Every child is visited and intTempID is overwritten each time, so the last child
                ' whose first attribute reads INPUT, in any case, with non-empty text wins; when
                ' none qualifies, intTempID stays 0. Integer.Parse throws on non-numeric text,
                ' which again ends in the Catch.
                For intTemp = 0 To xmlTemps.ChildNodes.Count - 1

                    If xmlTemps.ChildNodes(intTemp).Attributes(0).InnerText.ToUpper = "INPUT" _
                    AndAlso xmlTemps.ChildNodes(intTemp).InnerText <> "" Then

                        intTempID = Integer.Parse(xmlTemps.ChildNodes(intTemp).InnerText)

                    End If
                Next

                ' Fetches the input template list and looks up the chosen ID. When it is not
                ' found, including ID 0, the first Template in the reply is used, and only a reply
                ' with no Template at all sets the 'no template' message.
                strResultT = mobjVFLink.mGetTemplates(True, "input", strErrorMsg)

                Dim xmlDoc2 As New Xml.XmlDataDocument
                xmlDoc2.XmlResolver = Nothing
                xmlDoc2.LoadXml(strResultT)
                xmlFolder = xmlDoc2.SelectSingleNode("descendant::Template[ID='" & intTempID.ToString() & "']")

                If xmlFolder Is Nothing = True Then

                    xmlFolder = xmlDoc2.SelectSingleNode("descendant::Template")
                    If xmlFolder Is Nothing = True Then
                        rstrErrorMsg = "テンプレートが１つも存在していません"
                        Exit Sub
                    End If

                End If

                ' Scans every Attribute node under the chosen template. The first one with an XML
                ' attribute named required whose text is TRUE, in any case, sets the message and
                ' returns, because the message forbids hiding the input area when a required
                ' attribute exists.
                Dim xmlAttributeNodes As Xml.XmlNodeList = xmlFolder.SelectNodes("descendant::Attribute")
                Dim inta As Integer = 0
                Dim intb As Integer = 0
                For inta = 0 To xmlAttributeNodes.Count - 1
                    For intb = 0 To xmlAttributeNodes(inta).Attributes.Count - 1
                        If xmlAttributeNodes(inta).Attributes(intb).Name = "required" _
                        AndAlso xmlAttributeNodes(inta).Attributes(intb).InnerText.ToUpper = "TRUE" Then
                            rstrErrorMsg = "テンプレート属性に必須項目が含まれている場合は、申請画面のDM連携入力域は非表示にできません"
                            Exit Sub
                        End If
                    Next
                Next

            End If


        Catch ex As Exception
            ' Every exception, whether from decryption, the remote calls, XML parsing or the
            ' template walk, collapses into this one message, so the cause is not passed on.
            rstrErrorMsg = "フォルダ情報取得でエラーが発生しました"
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the folder is found and its name read. A missing folder returns False
    ''' and leaves rstrErrorMsg untouched, while an exception sets the generic message and returns
    ''' False. It passes 1 where mCheckFolder passes 3 as the fourth argument of mGetFolders.
    ''' </summary>
    Public Shared Function mGetFolderName(ByVal vintFolderId As Integer, ByRef rstrFolderName As String, ByRef rstrErrorMsg As String) As Boolean
        mGetFolderName = True
        Try
            Dim strErrorMsg As String = String.Empty
            Dim strPassword As String = AesCrypt.Decrypt(pobjAdvToolCommon.DMPassword, pobjAdvToolCommon.DMSalt)
            Dim mobjVFLink As New clsVFLink(False)
            mobjVFLink.mInit(pobjAdvToolCommon.DMURL,
                clsAdvDBColmn.mGetOleDBString(afCommon.AdvCommonDefine.ADV_STR_DBCONNECT), Nothing, False)

            Dim strResult As String = mobjVFLink.mGetFolders(
                "ID",
                "equal",
                vintFolderId.ToString,
                1,
                pobjAdvToolCommon.DMUser,
                strPassword,
                strErrorMsg)

            Dim xmlDoc As New Xml.XmlDataDocument
            xmlDoc.XmlResolver = Nothing

            xmlDoc.LoadXml(strResult)

            Dim xmlFolder As Xml.XmlNode =
                 xmlDoc.SelectSingleNode("descendant::Folder[ID='" & vintFolderId.ToString() & "']")

            'フォルダを取得できた場合
            If xmlFolder Is Nothing = False Then
                'フォルダ名を取得
                Dim xmlFolderName As Xml.XmlNode = xmlFolder.SelectSingleNode("descendant::Name")
                ' Takes the first Name descendant of the folder node; if there is none, the
                ' NullReferenceException lands in the Catch and the function returns False.
                rstrFolderName = xmlFolderName.InnerText
            Else
                mGetFolderName = False
            End If

        Catch ex As Exception
            rstrErrorMsg = "フォルダ情報取得でエラーが発生しました"
            mGetFolderName = False
        End Try
    End Function

    ''' <summary>
    ''' アイテムコントロールが全く配置されていないエリアが存在しないかチェック
    ''' </summary>
    ''' <param name="rstrText"></param>
    ''' <remarks></remarks>
    Public Shared Sub mCheckItemControlNothing(ByRef rstrText As System.Text.StringBuilder)
        ' A Nothing block array and a form with just one block both get the 'no blocks placed'
        ' message.
        If pobjAdvForm.pobjBlock Is Nothing = False Then
            If pobjAdvForm.pobjBlock.Length > 1 Then
                Dim obj() As clsBlockCtrl
                Dim ctrlList = From MobjBlock In pobjAdvForm.pobjBlock
                               Where MobjBlock.penumBlockType = clsDefinition.enumBlockType.MultiLineBlock _
                               Or MobjBlock.penumBlockType = clsDefinition.enumBlockType.DetailBlock
                obj = ctrlList.ToArray
                ' When no multi-line or detail block exists, the form holds only label blocks and
                ' is rejected with its own message.
                If obj.Length > 0 Then
                    For Each MobjBlock In pobjAdvForm.pobjBlock
                        For Each mObjItemCtrl In MobjBlock.GetItems
                            ' Every block is scanned, label blocks included. An item whose control
                            ' array has two or fewer slots counts as empty and is named by the
                            ' title of the control in slot 1.
                            If mObjItemCtrl.pobjControl.Length <= 2 Then
                                rstrText.AppendLine(String.Format("{0}にコントロールが配置されていません", mObjItemCtrl.pobjControl(1).pobjCtrl.pstrTitle))
                            End If
                        Next
                    Next
                Else
                    rstrText.AppendLine("ラベルブロックのみのフォームを登録することはできません")
                End If
            Else
                rstrText.AppendLine("フォームにブロックが配置されていません")
            End If
        Else
            rstrText.AppendLine("フォームにブロックが配置されていません")
        End If

    End Sub

    ''' <summary>
    ''' 文字列をUpperにする。NULLの場合は空文字を返却する。
    ''' </summary>
    ''' <param name="vstrTarget"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function mStringToUpper(ByVal vstrTarget As String) As String
        ' Nothing maps to an empty string, so callers can compare the result without a null test;
        ' 'abc' gives 'ABC'.
        If vstrTarget Is Nothing Then Return ""
        Return vstrTarget.ToUpper
    End Function

    ''' <summary>
    ''' Returns True while another detail block may be added: with ADVINTDETAILMAX equal to N, up to
    ''' N-1 existing detail blocks give True, and N or more give False. No form, or no block array,
    ''' counts as room to add.
    ''' </summary>
    Public Shared Function DetailCountCheck() As Boolean
        If pobjAdvForm Is Nothing Then Return True
        If pobjAdvForm.pobjBlock Is Nothing Then Return True

        Dim Blocks = From MobjBlock In pobjAdvForm.pobjBlock
                     Where MobjBlock.penumBlockType = clsDefinition.enumBlockType.DetailBlock

        If Blocks.Count < clsDefinition.ADVINTDETAILMAX Then
            Return True
        End If

        'カウントが上限値に達していた場合はFalse
        Return False
    End Function

    ''' <summary>
    ''' フォーム上にブロックIDの重複があればFalse 無ければTrue
    ''' </summary>
    ''' <param name="vstrBlockKeyID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function mCheckBlockID(ByVal vstrBlockKeyID As String) As Boolean
        Dim aobjBlockCtrl() As clsBlockCtrl
        ' Nothing slots in the block array are skipped before keys are compared;
        ' pobjAdvForm.pobjBlock itself must not be Nothing.
        Dim CheckID = From MobjBlockCtrl In pobjAdvForm.pobjBlock
                      Where MobjBlockCtrl IsNot Nothing

        ' The filtered blocks are materialised once and then searched for vstrBlockKeyID.
        aobjBlockCtrl = CheckID.ToArray

        'フォーム上に指定されたblock-keyidがある場合
        Return IIf(aobjBlockCtrl.Where(Function(p As clsBlockCtrl) p.pstrBlockKeyID = vstrBlockKeyID).Any, False, True)

    End Function


    ''' <summary>
    ''' 重複しないコントロール名を返却する
    ''' </summary>
    ''' <param name="venumBlockType"></param>
    ''' <param name="vobjForm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNewBlockName(ByVal venumBlockType As clsDefinition.enumBlockType,
    Optional ByVal vobjForm As clsForm = Nothing) As Object
        ' Builds candidates from a prefix chosen by block type and a counter starting at 1, and
        ' rescans the form's blocks until no block's pstrGetName equals the candidate. With 行ブロック1
        ' and 行ブロック2 present, it tries 1 and 2 and returns 行ブロック3. An unknown block type returns
        ' Nothing at once; the result is typed Object.
        Dim strName As String
        Dim blnExist As Boolean
        Dim lngNo As Integer
        Dim objForm As clsForm
        ' IIf evaluates both arguments, but both are plain references, so this only falls back to
        ' the shared pobjAdvForm when no form is passed.
        objForm = IIf(vobjForm Is Nothing, pobjAdvForm, vobjForm)
        blnExist = False
        lngNo = 1
        Do Until blnExist = True
            Select Case venumBlockType
                Case clsDefinition.enumBlockType.MultiLineBlock
                    strName = "行ブロック" & lngNo.ToString
                Case clsDefinition.enumBlockType.DetailBlock
                    strName = "明細行ブロック" & lngNo.ToString
                Case clsDefinition.enumBlockType.LabelBlock
                    strName = "ラベルブロック" & lngNo.ToString
                Case clsDefinition.enumBlockType.DummyBlock
                    strName = "ダミー" & lngNo.ToString
                Case Else
                    Return Nothing
            End Select
            Dim objBlockCtrl = From MobjBlockCtrl In objForm.pobjBlock
                                Where MobjBlockCtrl IsNot Nothing
            ' Blocks with an empty name never match, so they never block a candidate.
            objBlockCtrl = objBlockCtrl.ToArray.Where(Function(p As clsBlockCtrl) String.IsNullOrEmpty(p.pstrGetName) = False _
                                And p.pstrGetName = strName)

            If objBlockCtrl.Count > 0 Then
                '重複ありの場合はラベル名の番号をカウントアップ
                lngNo += 1
            Else
                '重複なしの場合
                blnExist = True

            End If
        Loop
        Return strName
    End Function


    ''' <summary>
    ''' コントロールタイトル存在チェック 行B
    ''' </summary>
    ''' <param name="vstrTitle">あるか無いか調べたいコントロールのタイトル</param>
    ''' <returns>True:無い False：ある</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckCtrlTitle(ByVal vstrTitle As String) As Boolean
        'チェック済みのタイトル
        Dim objControl As clsControl() = RemoveControl(pobjAdvForm.GetControls(True), enumControlType.LabelControl, enumControlType.DummyControl)
        ' Label and dummy controls are excluded first, so a title used only by one of them counts
        ' as free. True means no remaining control uses vstrTitle.
        Dim blnIsExsist As Boolean = objControl.Where(Function(p As clsControl) p.pobjCtrl.pstrTitle = vstrTitle).Any
        Return IIf(blnIsExsist, False, True)
    End Function

    ''' <summary>
    ''' コントロールタイトル存在チェック 行C
    ''' </summary>
    ''' <param name="vstrTitle">あるか無いか調べたいコントロールのタイトル</param>
    ''' <returns>True:無い False：ある</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckCtrlTitle(ByVal vstrTitle As String,
    ByVal vstrNotBlockId As String) As Boolean
        'チェック済みのタイトル
        Dim objControl As clsControl() = RemoveControl(pobjAdvForm.GetControls(False), enumControlType.LabelControl, enumControlType.DummyControl)
        ' This overload takes controls from GetControls(False) and ignores those whose parent
        ' block key equals vstrNotBlockId, so the block being edited is checked against the rest
        ' of the form without matching its own controls.
        Dim blnIsExsist As Boolean = objControl.Where(Function(p As clsControl) p.pobjCtrl.pstrTitle = vstrTitle _
            And p.pobjParentBlock.pstrBlockKeyID <> vstrNotBlockId).Any
        Return IIf(blnIsExsist, False, True)
    End Function

    ''' <summary>
    ''' コントロールタイトルをコントロールIDに変換
    ''' ただし単語に<を含む場合 分岐条件や計算式はラジオボタングループの選択肢の文言を含む
    ''' </summary>
    ''' <param name="vstrTarget">タイトル文字列 例）Aaa<1></param>
    ''' <returns>IDに変換したもの</returns>
    ''' <remarks></remarks>
    Public Shared Function mConvID( _
    ByVal vstrTarget As String) As String
        Dim strTemp As String
        strTemp = vstrTarget
        If strTemp Is Nothing Then Return Nothing
        ' Without '<' the text is a plain title and resolves to the key of the first non-label,
        ' non-dummy control that has that title.
        If strTemp.IndexOf("<") = -1 Then
            'ただのタイトル文字列の場合
            '単純にタイトル文字列からコントロールIDに解決
            Dim chk = From MobjTemp In RemoveControl(pobjAdvForm.GetControls(True), enumControlType.LabelControl, enumControlType.DummyControl)
                      Where MobjTemp.pobjCtrl.pstrTitle = strTemp

            If chk.Count = 0 Then
                '見つからなかった場合、「Nothing」を返却 エラー対応は呼び出し元で
                Return Nothing
            Else
                Return chk.ToArray(0).pstrCtrlKeyID
            End If
        Else
            'ラジオボタンの場合
            '左辺からラジオボタングルーブコントロールIDを解決
            Dim strID As String = Nothing
            Dim strWord() As String
            ' The radio form is 'title<choice>': splitting on '<' gives 'title' and 'choice>', and
            ' the next line drops the last character. 'Aaa<1>' yields 'Aaa' and '1'; the text must
            ' end in '>' for the choice to come out whole.
            strWord = strTemp.Split("<")
            strWord(1) = strWord(1).Substring(0, strWord(1).Length - 1)
            Dim chk = From MobjTemp In RemoveControl(pobjAdvForm.GetControls(True), enumControlType.LabelControl, enumControlType.DummyControl)
                      Where MobjTemp.pobjCtrl.pstrTitle = strWord(0)

            If chk.Count = 0 Then
                Return Nothing '見つからなかった場合、「Nothing」を返却 エラー対応は呼び出し元で
            Else
                'ラジオグループコントロール解決
                Dim MobjCtrl As clsControl
                MobjCtrl = chk.ToArray(0)
                'それに対応するラジオボタンコントロールを解決
                strID = MobjCtrl.pstrCtrlKeyID

                ' The matched control is cast to a radio group, and its radios are searched by
                ' pstrPreFixBack, the choice text written inside the angle brackets. A match
                ' returns 'groupKey,radioKey', for example '10,3'.
                Dim CheckCtrlRadio = From MobjRadio In CType(MobjCtrl.pobjCtrl, clsCtrlRadioGroup).pobjRadio
                                     Where MobjRadio.pstrPreFixBack = strWord(1)

                If CheckCtrlRadio.Count = 0 Then
                    Return Nothing
                Else
                    'ラジオボタングルーブコントロールID,ラジオボタンコントロールIDを文字列連結
                    strID = strID & "," & CheckCtrlRadio.ToArray(0).pstrRadioKeyID
                End If

            End If
            Return strID

        End If

    End Function

    ''' <summary>
    ''' コントロールタイトルをコントロールIDに変換
    ''' ただし単語に<を含む場合 分岐条件や計算式はラジオボタングループの選択肢の文言を含む
    ''' </summary>
    ''' <param name="vstrTarget">タイトル文字列 例）Aaa<1></param>
    ''' <returns>IDに変換したもの</returns>
    ''' <remarks></remarks>
    Public Shared Function mConvID( _
    ByVal vstrTarget As String, _
    ByVal vobjTargetBlock As clsBlockCtrl) As String
        ' Same conversion as the form-wide overload, but it searches only
        ' vobjTargetBlock.GetControls(), so equal titles in other blocks are never picked up;
        ' vobjTargetBlock must not be Nothing.
        Dim strTemp As String
        strTemp = vstrTarget
        If strTemp Is Nothing Then Return Nothing
        If strTemp.IndexOf("<") = -1 Then
            'ただのタイトル文字列の場合
            '単純にタイトル文字列からコントロールIDに解決
            Dim chk = From MobjTemp In RemoveControl(vobjTargetBlock.GetControls(), enumControlType.LabelControl, enumControlType.DummyControl)
                      Where MobjTemp.pobjCtrl.pstrTitle = strTemp

            If chk.Count = 0 Then
                '見つからなかった場合、「Nothing」を返却 エラー対応は呼び出し元で
                Return Nothing
            Else
                Return chk.ToArray(0).pstrCtrlKeyID
            End If

        Else
            'ラジオボタンの場合
            '左辺からラジオボタングルーブコントロールIDを解決
            Dim strID As String = Nothing
            Dim strWord() As String
            strWord = strTemp.Split("<")
            ' Same '<' split and trailing-character trim as the form-wide overload.
            strWord(1) = strWord(1).Substring(0, strWord(1).Length - 1)
            Dim chk = From MobjTemp In RemoveControl(vobjTargetBlock.GetControls(), enumControlType.LabelControl, enumControlType.DummyControl)
                      Where MobjTemp.pobjCtrl.pstrTitle = strWord(0)

            If chk.Count = 0 Then
                Return Nothing '見つからなかった場合、「Nothing」を返却 エラー対応は呼び出し元で
            Else
                'ラジオグループコントロール解決
                Dim MobjCtrl As clsControl
                MobjCtrl = chk.ToArray(0)
                'それに対応するラジオボタンコントロールを解決
                strID = MobjCtrl.pstrCtrlKeyID

                ' The CType throws InvalidCastException if the title belongs to a control that is
                ' not a radio group.
                Dim CheckCtrlRadio = From MobjRadio In CType(MobjCtrl.pobjCtrl, clsCtrlRadioGroup).pobjRadio
                                     Where MobjRadio.pstrPreFixBack = strWord(1)

                If CheckCtrlRadio.Count = 0 Then
                    Return Nothing
                Else
                    'ラジオグループコントロールID,ラジオボタンコントロールIDを文字列連結
                    strID = strID & "," & CheckCtrlRadio.ToArray(0).pstrRadioKeyID
                End If

            End If
            Return strID

        End If

    End Function

    ''' <summary>
    ''' コントロールIDをコントロールタイトルに変換
    ''' ただし単語に,を含む場合 分岐条件や計算式はラジオボタングループの選択肢の文言を含む
    ''' </summary>
    ''' <param name="vstrTarget">IDTextBox,RadioButtonGroup,Radioの連結形式 </param>
    ''' <returns> 変換したタイトル</returns>
    ''' <remarks></remarks>
    Public Shared Function mConvTitle( _
    ByVal vstrTarget As String, _
    Optional ByVal vobjForm As clsForm = Nothing) As String

        ' Inverse of mConvID: a key without a comma returns its control's title, and
        ' 'groupKey,radioKey' returns 'title<choice>'. With group 10 titled 'Aaa' and radio 3
        ' whose pstrPreFixBack is '1', '10,3' gives 'Aaa<1>'.
        Dim strTemp As String = vstrTarget
        Dim MobjForm As clsForm = IIf(vobjForm Is Nothing, pobjAdvForm, vobjForm)
        If strTemp Is Nothing Then Return Nothing
        If strTemp.IndexOf(",") = -1 Then
            'ただのID+タイトル文字列の場合
            '単純にコントロールIDからタイトルに解決
            Dim chk = From MobjTemp In RemoveControl(MobjForm.GetControls(True), enumControlType.LabelControl, enumControlType.DummyControl)
                      Where MobjTemp.pstrCtrlKeyID = strTemp

            If chk.Count = 0 Then
                '見つからなかった場合、「Nothing」を返却 エラー対応は呼び出し元で
                Return Nothing
            Else
                Return chk.ToArray(0).pobjCtrl.pstrTitle
            End If
        Else
            'ラジオボタンの場合
            '左辺からラジオボタングルーブコントロールIDを解決
            Dim strWord() As String
            strWord = strTemp.Split(",")
            'ラジオグループコントロール解決
            Dim chk2 = From MobjTemp1 In MobjForm.GetControls(False)
                       Where MobjTemp1.pstrCtrlKeyID = strWord(0)

            If chk2.Count = 0 Then
                '見つからなかった場合、「Nothing」を返却 エラー対応は呼び出し元で
                Return Nothing
            Else
                'ラジオボタンコントロール解決
                Dim MobjCtrl As clsControl
                MobjCtrl = chk2.ToArray(0)
                Dim CheckCtrlRadio = From MobjRadio In CType(MobjCtrl.pobjCtrl, clsCtrlRadioGroup).pobjRadio
                                     Where MobjRadio.pstrRadioKeyID = strWord(1)

                If CheckCtrlRadio.Count = 0 Then
                    Return Nothing
                Else
                    ' The result is rebuilt in the same 'title<choice>' shape that mConvID parses,
                    ' so converting in both directions returns the starting value when titles and
                    ' choices are unique.
                    Return MobjCtrl.pobjCtrl.pstrTitle & "<" & CheckCtrlRadio.ToArray(0).pstrPreFixBack & ">"
                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' コントロールIDをコントロールタイトルに変換
    ''' ただし単語に,を含む場合 分岐条件や計算式はラジオボタングループの選択肢の文言を含む
    ''' </summary>
    ''' <param name="vstrTarget">IDTextBox,RadioButtonGroup,Radioの連結形式 </param>
    ''' <returns> 変換したタイトル</returns>
    ''' <remarks></remarks>
    Public Shared Function mConvTitle( _
    ByVal vstrTarget As String, _
    ByVal vobjBlock As clsBlockCtrl) As String

        ' Block-scoped version of mConvTitle; both the plain and the radio lookups search only
        ' vobjBlock.GetControls().
        Dim strTemp As String

        strTemp = vstrTarget

        If strTemp Is Nothing Then Return Nothing
        If strTemp.IndexOf(",") = -1 Then
            'ただのID+タイトル文字列の場合
            '単純にコントロールIDからタイトルに解決
            Dim chk = From MobjTemp In RemoveControl(vobjBlock.GetControls(), enumControlType.LabelControl, enumControlType.DummyControl)
                      Where MobjTemp.pstrCtrlKeyID = strTemp

            If chk.Count = 0 Then
                '見つからなかった場合、「Nothing」を返却 エラー対応は呼び出し元で
                Return Nothing
            Else
                Return chk.ToArray(0).pobjCtrl.pstrTitle
            End If
        Else
            'ラジオボタンの場合
            '左辺からラジオボタングルーブコントロールIDを解決

            Dim strWord() As String
            strWord = strTemp.Split(",")
            'ラジオグループコントロール解決
            Dim chk = From MobjTemp1 In vobjBlock.GetControls()
                      Where MobjTemp1.pstrCtrlKeyID = strWord(0)

            If chk.Count = 0 Then
                '見つからなかった場合、「Nothing」を返却 エラー対応は呼び出し元で
                Return Nothing
            Else
                'ラジオボタンコントロール解決
                Dim MobjCtrl As clsControl
                MobjCtrl = chk.ToArray(0)
                ' The matched control is cast to a radio group; a key that belongs to another
                ' control type throws InvalidCastException.
                Dim CheckCtrlRadio = From MobjRadio In CType(MobjCtrl.pobjCtrl, clsCtrlRadioGroup).pobjRadio
                                     Where MobjRadio.pstrRadioKeyID = strWord(1)

                If CheckCtrlRadio.Count = 0 Then
                    Return Nothing
                Else
                    Return MobjCtrl.pobjCtrl.pstrTitle & "<" & CheckCtrlRadio.ToArray(0).pstrPreFixBack & ">"
                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' コントロールリストのタイトルを提供
    ''' </summary>
    ''' <param name="venumBlockType"></param>
    ''' <param name="vobjTargetCtrl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetControlListText(ByVal venumBlockType As clsDefinition.enumBlockType,
    ByVal vobjTargetCtrl As clsControl) As String()
        Dim strName() As String = Nothing
        ' Collects titles of text boxes placed in blocks of the requested type; the ZenKaku
        ' Character test below is the same field kind that mCheckRouteFinderCtrlIDExist demands
        ' for route-finder stations.
        Dim ctrlList = From MobjCtrl In GetControl(pobjAdvForm.GetControls(False), enumControlType.TextBoxControl)
                           Where MobjCtrl.penumBlockType = venumBlockType

        ' 明細行ブロックで配置されている場合は
        ' 同一明細行のコントロールのみをセットする
        If venumBlockType = clsDefinition.enumBlockType.DetailBlock Then
            ' For detail blocks the list is narrowed to the block that holds vobjTargetCtrl, which
            ' is read only in this case.
            ctrlList = From MobjCtrl In ctrlList _
            Where MobjCtrl.pobjParentBlock.pstrBlockKeyID _
            = vobjTargetCtrl.pobjParentBlock.pstrBlockKeyID
        End If
        Dim MCtrlTextBox As clsCtrlTextBox
        For Each MobjCtrl In ctrlList.ToArray
            MCtrlTextBox = CType(MobjCtrl.pobjCtrl, clsCtrlTextBox)
            ' Both genre and character kind must match, so a Character text box with another kind
            ' is left out.
            If MCtrlTextBox.pshtGenre = enumTextBoxType.Character _
            AndAlso MCtrlTextBox.pshtCharKind = enumCharKindType.ZenKaku Then
                mArrayAdd(strName, MCtrlTextBox.pstrTitle)
            End If

        Next
        ' Returns Nothing rather than an empty array when no text box qualifies, because strName
        ' starts as Nothing and mArrayAdd is never called.
        Return strName

    End Function

    ''' <summary>
    ''' チェックボックス　由来か、タイトルからタイトル配列を除外した配列を返す 
    ''' </summary>
    ''' <param name="vastrTitle">タイトル配列</param>
    ''' <param name="vblnGetDMAttribute"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function pSetNotRadioJobNoItemTitle(ByVal vastrTitle() As String, ByVal vblnGetDMAttribute As Boolean) As String()
        ' Starts from the caller's title array and appends the titles of every multi-line block
        ' control plus sum controls in detail blocks, after removing reference, label, dummy,
        ' job-number and radio-button controls. The Boolean is passed straight to GetControls.
        Dim strTitle() As String = vastrTitle
        Dim MobjControls As clsControl()
        Dim MobjTitle As IEnumerable(Of clsControl)

        MobjControls = RemoveControl(pobjAdvForm.GetControls(vblnGetDMAttribute), enumControlType.ReferenceControl,
                        enumControlType.LabelControl, enumControlType.DummyControl,
                        enumControlType.JobNoControl, enumControlType.RadioButtonControl)
        ' The parentheses group the detail test: any control in a multi-line block is kept, while
        ' in a detail block only DetailSum controls are kept.
        MobjTitle = MobjControls.Where(Function(p As clsControl) p.penumBlockType = clsDefinition.enumBlockType.MultiLineBlock _
                                    Or (p.penumBlockType = clsDefinition.enumBlockType.DetailBlock _
                                    And p.pshtType = enumControlType.DetailSum))
        For Each MobjControl In MobjTitle.ToArray
            mArrayAdd(strTitle, MobjControl.pobjCtrl.pstrTitle)
        Next


        Return strTitle

    End Function

    ''' <summary>
    ''' ラジオボタン以外　由来か、タイトルからタイトル配列を除外した配列を返す 
    ''' </summary>
    ''' <param name="vastrTitle">タイトル配列</param>
    ''' <param name="vblnGetDMAttribute">タイトル配列</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function pSetNotRadioItemTitle(ByVal vastrTitle() As String, ByVal vblnGetDMAttribute As Boolean) As String()
        ' Same as pSetNotRadioJobNoItemTitle except that job-number controls are not removed, so
        ' their titles are appended as well.
        Dim strTitle() As String = vastrTitle
        Dim MobjControls As clsControl()
        Dim MobjTitle As IEnumerable(Of clsControl)

        MobjControls = RemoveControl(pobjAdvForm.GetControls(vblnGetDMAttribute), enumControlType.ReferenceControl,
                        enumControlType.LabelControl, enumControlType.DummyControl, enumControlType.RadioButtonControl)
        MobjTitle = MobjControls.Where(Function(p As clsControl) p.penumBlockType = clsDefinition.enumBlockType.MultiLineBlock _
                                    Or (p.penumBlockType = clsDefinition.enumBlockType.DetailBlock _
                                    And p.pshtType = enumControlType.DetailSum))
        For Each MobjControl In MobjTitle.ToArray
            mArrayAdd(strTitle, MobjControl.pobjCtrl.pstrTitle)
        Next

        Return strTitle
    End Function

    ''' <summary>
    ''' Returns True when no control from GetControls(True) already holds vobjTarget as its key, and
    ''' False when one does.
    ''' </summary>
    Public Shared Function mCheckCtrlID(ByVal vobjTarget As String) As Boolean
        Dim MobjFindCtrl = From MobjTemp In pobjAdvForm.GetControls(True)
                           Where MobjTemp.pstrCtrlKeyID = vobjTarget

        If MobjFindCtrl.Count > 0 Then
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' ラジオボタン項目かどうかを判定
    ''' </summary>
    ''' <param name="vstrTargetItem">項目文字列（コントロールID形式）</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function mChkRadioItem(ByVal vstrTargetItem As String) As Boolean
        ' Expects 'groupKey,radioKey'. Without a comma strTitle has one element, and reading
        ' strTitle(1) throws once a group with that key is found. Returns True only when the group
        ' exists and holds a radio with the given key; a missing group returns False.
        Dim strTitle() As String = vstrTargetItem.Split(",")
        Dim CheckRGCtrl = From MobjControl In pobjAdvForm.GetControls(False)
                          Where MobjControl.pstrCtrlKeyID = strTitle(0)
        Dim MobjRGCtrl As clsCtrlRadioGroup
        If CheckRGCtrl.Count > 0 Then
            ' The first control with the key is cast to a radio group, which throws
            ' InvalidCastException for any other control type.
            MobjRGCtrl = CType(CheckRGCtrl.ToArray(0).pobjCtrl, clsCtrlRadioGroup)
            Dim CheckRadio = From MObjRadio In MobjRGCtrl.pobjRadio
                             Where MObjRadio.pstrRadioKeyID = strTitle(1)
            '指定されたコントロールIDをもつラジオボタングループが存在する場合
            Return CheckRadio.Any
        End If
        Return False
    End Function

    ''' <summary>
    ''' 明細小計コントロール計算方法設定用コントロールセット
    ''' </summary>
    ''' <param name="vobjDetailBlock">明細ブロック</param>
    ''' <param name="rastrCtrlID">明細ブロックに配置されているすべてのコントロールのID(out)</param>
    ''' <returns>明細ブロックに配置されているすべてのコントロールのタイトル</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDetailSumTextControlList(ByVal vobjDetailBlock As clsBlockCtrl,
    Optional ByRef rastrCtrlID() As String = Nothing) _
    As String()
        Dim astr() As String = Nothing : Dim astrID() As String = Nothing
        Dim objCtrl As IEnumerable(Of clsControl)
        ' The candidates are the text box, route-finder and subtotal controls of the detail block.
        objCtrl = vobjDetailBlock.GetControls.Where(Function(p As clsControl) p.pshtType = enumControlType.TextBoxControl _
        Or p.pshtType = enumControlType.RouteControl Or p.pshtType = enumControlType.DetailCalc)

        ' Controls in column 1 of the block are removed one key at a time; ToArray materialises
        ' each pass, so every filter works on the result so far with the key from its own
        ' iteration.
        For Each mobjCtrl In vobjDetailBlock.pobjBlock.pobjColumn(1).GetControls
            Dim strColumnCtrlKeyID As String = mobjCtrl.pstrCtrlKeyID
            objCtrl = objCtrl.ToArray.Where(Function(p As clsControl) p.pstrCtrlKeyID <> strColumnCtrlKeyID)
        Next

        ' Text boxes are listed only when of Number genre, while route-finder and subtotal
        ' controls are always listed. Titles and keys are added together, so astr(i) and
        ' rastrCtrlID(i) describe the same control.
        For Each objCtrlLoopVar As clsControl In objCtrl
            If objCtrlLoopVar.pshtType = enumControlType.TextBoxControl Then
                If CType(objCtrlLoopVar.pobjCtrl, clsCtrlTextBox).pshtGenre = enumTextBoxType.Number Then
                    mArrayAdd(astr, objCtrlLoopVar.pobjCtrl.pstrTitle)
                    mArrayAdd(astrID, objCtrlLoopVar.pstrCtrlKeyID)
                End If
            Else
                mArrayAdd(astr, objCtrlLoopVar.pobjCtrl.pstrTitle)
                mArrayAdd(astrID, objCtrlLoopVar.pstrCtrlKeyID)
            End If
        Next
        ' Both arrays stay Nothing when no control qualifies.
        rastrCtrlID = astrID
        Return astr
    End Function

    ''' <summary>
    ''' 計算設定対象コントロールリスト検索
    ''' </summary>
    ''' <param name="vblnNotMe">自分自身を許可しないならばTrue</param>
    ''' <param name="venumSelectType">選択タイプ</param>
    ''' <param name="vobjBlock">選択タイプが明細行ブロックの場合必要</param>
    ''' <returns>コントロールのタイトルのArray</returns>
    ''' <remarks></remarks>
    Public Shared Function GetControlListCalc(ByVal vblnNotMe As Boolean,
    ByVal venumSelectType As enumCalcTargetSelectType,
    Optional ByVal vobjBlock As clsBlockCtrl = Nothing) As String()
        Dim strName() As String = Nothing
        Dim objCtrl As IEnumerable(Of clsControl)
        Dim strMeID As String = Nothing
        ' Without a block the whole form is searched; a block is required for DetailType
        ' selections.
        If vobjBlock Is Nothing Then
            objCtrl = pobjAdvForm.GetControls(False)
        Else
            objCtrl = vobjBlock.GetControls
        End If
        Dim shtDetailRow As Short
        Dim shtField As Short
        Dim shtRow As Short
        Dim shtBlock As Short
        ' With vblnNotMe set, the selected control's key is looked up through pobjAdvSelect so
        ' that it can be removed below and a calculation cannot list itself. The control slot
        ' index is pshtSelectCtrl plus one.
        If vblnNotMe Then
            shtBlock = pobjAdvSelect.pshtSelctBlock
            shtRow = pobjAdvSelect.pshtSelectLine
            shtField = pobjAdvSelect.pshtSelectLineItem
            shtDetailRow = pobjAdvSelect.pshtSelectCtrl + 1

            ' Multi-line blocks address a control by line and item; other blocks address it by
            ' column, where the slot may be empty and strMeID then stays Nothing.
            If pobjAdvForm.pobjBlock(shtBlock).penumBlockType _
            = clsDefinition.enumBlockType.MultiLineBlock Then
                strMeID = pobjAdvForm.pobjBlock(shtBlock).pobjBlock.pobjLine(shtRow).pobjItem(shtField).pobjControl(shtDetailRow).pstrCtrlKeyID

            Else
                If pobjAdvForm.pobjBlock(shtBlock).pobjBlock.pobjColumn(shtRow).pobjColumn.pobjControl(shtDetailRow) Is Nothing = False Then
                    strMeID = pobjAdvForm.pobjBlock(shtBlock).pobjBlock.pobjColumn(shtRow).pobjColumn.pobjControl(shtDetailRow).pstrCtrlKeyID
                End If

            End If
        End If
        ' MeType keeps the selected block's controls, DetailType keeps detail-block controls
        ' except sums, MultiLineType keeps multi-line controls, MultiLineAndSum keeps multi-line
        ' controls plus sums anywhere, NotSumType drops sums, and AllType applies no filter.
        Select Case venumSelectType
            Case enumCalcTargetSelectType.MeType
                Dim objCtrlBlock As clsBlockCtrl
                shtBlock = pobjAdvSelect.pshtSelctBlock
                objCtrlBlock = pobjAdvForm.pobjBlock(shtBlock)
                objCtrl = objCtrl.Where(Function(p As clsControl) p.pobjParentBlock.pstrBlockKeyID = objCtrlBlock.pstrBlockKeyID)
            Case enumCalcTargetSelectType.AllType
            Case enumCalcTargetSelectType.DetailType
                objCtrl = objCtrl.Where(Function(p As clsControl) p.pobjParentBlock.penumBlockType = clsDefinition.enumBlockType.DetailBlock _
                                        And p.pshtType <> enumControlType.DetailSum)
            Case enumCalcTargetSelectType.MultiLineType
                objCtrl = objCtrl.Where(Function(p As clsControl) p.pobjParentBlock.penumBlockType = clsDefinition.enumBlockType.MultiLineBlock)
            Case enumCalcTargetSelectType.MultiLineAndSum
                objCtrl = objCtrl.Where(Function(p As clsControl) p.pobjParentBlock.penumBlockType = clsDefinition.enumBlockType.MultiLineBlock _
                Or p.pshtType = enumControlType.DetailSum)
            Case enumCalcTargetSelectType.NotSumType
                objCtrl = objCtrl.Where(Function(p As clsControl) p.pshtType <> enumControlType.DetailSum)
        End Select
        Dim MobjCtrl As clsControl
        Dim MCtrlTextBox As clsCtrlTextBox
        ' Only numeric-capable control types remain; text boxes are then further limited to Number
        ' genre in the loop below.
        objCtrl = objCtrl.Where(Function(p As clsControl) p.pshtType = enumControlType.TextBoxControl _
                                Or p.pshtType = enumControlType.CalcControl _
                                Or p.pshtType = enumControlType.RouteControl _
                                Or p.pshtType = enumControlType.DetailCalc _
                                Or p.pshtType = enumControlType.DetailSum _
        )
        If String.IsNullOrEmpty(strMeID) = False Then

            ' Drops the selected control by key: a selected key of '8' removes only the control
            ' keyed '8'.
            objCtrl = objCtrl.Where(Function(p) p.pstrCtrlKeyID <> strMeID)

        End If
        For Each MobjCtrl In objCtrl.ToArray
            'テキスト型の場合のみ選択理由チェック
            If MobjCtrl.pshtType = enumControlType.TextBoxControl Then
                MCtrlTextBox = CType(MobjCtrl.pobjCtrl, clsCtrlTextBox)
                If MCtrlTextBox.pshtGenre = enumTextBoxType.Number Then
                    mArrayAdd(strName, MobjCtrl.pobjCtrl.pstrTitle)
                End If
            Else
                mArrayAdd(strName, MobjCtrl.pobjCtrl.pstrTitle)
            End If

        Next
        ' Nothing when no control qualifies, since strName starts as Nothing.
        Return strName
    End Function

    ''' <summary>
    ''' 選択中のブロックが明細行ブロック以外か、経路検索コントロールが配置されていればTrue
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CountDetailRouteFinder() As Boolean

        Dim objCtrl As IEnumerable(Of clsControl)

        ' Reads the selected block index from pobjAdvSelect. A block that is not a detail block
        ' always returns True, while a detail block returns True only when it holds at least one
        ' route-finder control.
        Dim shtBlock As Short = pobjAdvSelect.pshtSelctBlock

        If pobjAdvForm.pobjBlock(shtBlock).penumBlockType <> clsDefinition.enumBlockType.DetailBlock Then Return True

        objCtrl = pobjAdvForm.pobjBlock(shtBlock).GetControls.Where(Function(p As clsControl) p.pshtType = enumControlType.RouteControl)

        If objCtrl.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' コントロールの存在確認
    ''' </summary>
    ''' <param name="vaobjControl"></param>
    ''' <param name="venumControlType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function mControlExist(ByVal vaobjControl() As clsControl, ByVal venumControlType As enumControlType) As Boolean
        ' True when at least one control in vaobjControl has the given type; an empty array gives
        ' False.
        Dim astrControl() As clsControl = vaobjControl
        astrControl = GetControl(astrControl, venumControlType)
        If astrControl Is Nothing Then Return False
        If astrControl.Count > 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' 計算コントロールの対象
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum enumCalcTargetSelectType
        ''' <summary>
        ''' 自分自身
        ''' </summary>
        ''' <remarks></remarks>
        MeType = 1
        ''' <summary>
        ''' 明細行
        ''' </summary>
        ''' <remarks></remarks>
        DetailType = 2
        ''' <summary>
        ''' 行ブロック
        ''' </summary>
        ''' <remarks></remarks>
        MultiLineType = 3
        ''' <summary>
        ''' すべて
        ''' </summary>
        ''' <remarks></remarks>
        AllType = 4
        ''' <summary>
        ''' 行ブロック・合計
        ''' </summary>
        ''' <remarks></remarks>
        MultiLineAndSum = 5
        ''' <summary>
        ''' すべて（合計除外）
        ''' </summary>
        NotSumType = 6
    End Enum

End Class
