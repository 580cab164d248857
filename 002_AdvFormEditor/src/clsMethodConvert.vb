' Converts a control entity stored in the older form-editor format into the editor's current
' control entity types. The single shared function reads the runtime type name of the wrapped old
' control, creates the matching new control class and copies its members one by one into a fresh
' wrapper that keeps the same control key ID. Old placeholder entries become new placeholder
' controls. Job-number controls also build their numbering settings from the old form's job-number
' data, so the old form is passed in alongside the control. Nested objects are either rebuilt
' field by field or passed through clsSerializer.CopyObject instead of being assigned directly.
Option Strict On
Option Explicit On

Imports FENDADEX.EV.AF.FormEditor.Convert.Const
Imports FENDADEX.EV.AF.Form
Imports FENDADEX.EV.AF.Form.JobNo
Imports FENDADEX.EV.AF.FormEditor.Convert

''' <summary>
''' Holds only shared members and no instance state, so the conversion needs no instance of the
''' class.
''' </summary>
Public Class clsMethodConvert
#Region " 内部利用関数 "
    ''' <summary>
    ''' Returns a new wrapper whose control matches the type of vobjTarget.pobjCtrl. Neither
    ''' vobjTarget nor its pobjCtrl may be Nothing, because the type name is read before any check.
    ''' vobjOldForm is read only in the job-number branch. If the old control's type name matches
    ''' none of the cases below, the returned wrapper carries the key ID but its pobjCtrl is not
    ''' assigned here.
    ''' </summary>
    Private Shared Function ConvertControl(
    ByVal vobjTarget As FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsControl, _
    ByVal vobjOldForm As FENDADEX.EV.AF.FormEditor.Convert.Entity.Base.clsForm) _
    As Entity.Control.clsControl

        '空「コントロール」の場合、フォーム上では「コントロール」を作成しない。
        If vobjTarget.pobjCtrl.GetType().Name = GetType(FENDADEX.EV.AF.FormEditor.Convert.Entity.Base.clsArrayDummy).Name Then
            ' Types are compared by their simple Name, not by full type identity, so a class named
            ' clsArrayDummy from any namespace takes this branch. The placeholder keeps the key ID
            ' so the entry can still be identified after conversion.
            Dim objCtrl As New Entity.Control.clsControl()
            objCtrl.pstrCtrlKeyID = vobjTarget.pstrCtrlKeyID
            objCtrl.pobjCtrl = New Entity.Control.clsCtrlDummy()
            Return objCtrl
        End If

        ' The key ID is copied once, before the Select, and applies to every branch below, so each
        ' Case only has to set pobjCtrl.
        Dim objControl As New Entity.Control.clsControl()
        objControl.pstrCtrlKeyID = vobjTarget.pstrCtrlKeyID

        '新バージョンの「コントロール」の型に変換する。
        Select Case vobjTarget.pobjCtrl.GetType().Name
            '計算コントロール
            Case GetType(FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlCalc).Name
                ' Each branch follows the same pattern: create the new control, cast the old
                ' control to the concrete type whose name matched, copy the members and then
                ' attach the new control to objControl. The cast expects the old object to really
                ' be that type, not just a type with the same name.
                Dim objCalc As New AdvFormEditor.Entity.Control.clsCtrlCalc()
                Dim objOldCalc As FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlCalc = _
                    CType(vobjTarget.pobjCtrl, FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlCalc)

                '情報のコピー
                objCalc.pblnComma = objOldCalc.pblnComma
                objCalc.pshtDecimal = objOldCalc.pshtDecimal
                objCalc.pshtType = objOldCalc.pshtType
                ' Unlike the scalar members around it, the calculation method is passed through
                ' clsSerializer.CopyObject rather than assigned directly from the old control.
                objCalc.pstrCalcMethod = AdvFormEditor.Logic.FormCommon.clsSerializer.CopyObject( _
                    objOldCalc.pstrCalcMethod)
                objCalc.pstrDetailCalcType = objOldCalc.pstrDetailCalcType
                objCalc.pstrDetailCtrl = objOldCalc.pstrDetailCtrl
                objCalc.pstrID = objOldCalc.pstrID
                objCalc.pstrPreFixBack = objOldCalc.pstrPreFixBack
                objCalc.pstrPreFixFore = objOldCalc.pstrPreFixFore
                objCalc.pstrRW = objOldCalc.pstrRW
                objCalc.pstrTitle = objOldCalc.pstrTitle

                objControl.pobjCtrl = objCalc

                '印鑑コントロール
            Case GetType(FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlCheck).Name
                ' Only carriage return, initial state, ID, back prefix, pstrRW and title are
                ' carried over for this control. The old member pstrPrefixBack differs from the
                ' new pstrPreFixBack only in letter case, which VB name resolution ignores.
                Dim objCheck As New AdvFormEditor.Entity.Control.clsCtrlCheck()
                Dim objOldCheck As FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlCheck = _
                    CType(vobjTarget.pobjCtrl, FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlCheck)

                objCheck.pblnCarriageReturn = objOldCheck.pblnCarriageReturn
                objCheck.pblnInitial = objOldCheck.pblnInitial
                objCheck.pstrID = objOldCheck.pstrID
                objCheck.pstrPreFixBack = objOldCheck.pstrPrefixBack
                objCheck.pstrRW = objOldCheck.pstrRW
                objCheck.pstrTitle = objOldCheck.pstrTitle

                objControl.pobjCtrl = objCheck

                '日付コントロール
            Case GetType(FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlDate).Name
                ' The Short initial value is copied numerically, without any translation between
                ' the old and new classes.
                Dim objDate As New AdvFormEditor.Entity.Control.clsCtrlDate()
                Dim objOldDate As FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlDate = _
                    CType(vobjTarget.pobjCtrl, FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlDate)

                objDate.pshtInitial = objOldDate.pshtInitial
                objDate.pstrID = objOldDate.pstrID
                objDate.pstrPreFixBack = objOldDate.pstrPreFixBack
                objDate.pstrPreFixFore = objOldDate.pstrPreFixFore
                objDate.pstrRW = objOldDate.pstrRW
                objDate.pstrTitle = objOldDate.pstrTitle

                objControl.pobjCtrl = objDate

                'コードコントロール
            Case GetType(FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlDrop).Name
                Dim objDrop As New AdvFormEditor.Entity.Control.clsCtrlDrop()
                Dim objOldDrop As FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlDrop = _
                    CType(vobjTarget.pobjCtrl, FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlDrop)

                'コードコントロールの設定
                If objOldDrop.pobjMasterConfig IsNot Nothing Then
                    objDrop.pobjMasterConfig = New clsAdvMasterData()
                    objDrop.pobjMasterConfig.pblnDetail = objOldDrop.pobjMasterConfig.pblnDetail
                    ' CType between enum types converts by underlying value. For example, an old
                    ' penumTableViewType stored as 2 becomes the new enumTableViewType member
                    ' whose value is 2, so both enums must keep the same numbering for the result
                    ' to mean the same thing.
                    objDrop.pobjMasterConfig.penumTableViewType = CType(objOldDrop.pobjMasterConfig.penumTableViewType, FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster.enumTableViewType)
                    objDrop.pobjMasterConfig.pshtColmnType = objOldDrop.pobjMasterConfig.pshtColmnType
                    objDrop.pobjMasterConfig.pshtMasterType = objOldDrop.pobjMasterConfig.pshtMasterType
                    objDrop.pobjMasterConfig.pstrConnectString = objOldDrop.pobjMasterConfig.pstrConnectString
                    objDrop.pobjMasterConfig.pstrCtrlKeyID = objOldDrop.pobjMasterConfig.pstrCtrlKeyID
                    objDrop.pobjMasterConfig.pstrDataBaseName = objOldDrop.pobjMasterConfig.pstrDataBaseName
                    objDrop.pobjMasterConfig.pstrDBName = objOldDrop.pobjMasterConfig.pstrDBName
                    objDrop.pobjMasterConfig.pstrDspColumn = objOldDrop.pobjMasterConfig.pstrDspColumn
                    objDrop.pobjMasterConfig.pstrKeyColumn = objOldDrop.pobjMasterConfig.pstrKeyColumn
                    ' Connection details, including user name and password, are copied verbatim as
                    ' plain strings into the new configuration.
                    objDrop.pobjMasterConfig.pstrPassword = objOldDrop.pobjMasterConfig.pstrPassword
                    objDrop.pobjMasterConfig.pstrSchemaName = objOldDrop.pobjMasterConfig.pstrSchemaName
                    objDrop.pobjMasterConfig.pstrSortColumn = objOldDrop.pobjMasterConfig.pstrSortColumn
                    objDrop.pobjMasterConfig.pstrTableName = objOldDrop.pobjMasterConfig.pstrTableName
                    objDrop.pobjMasterConfig.pstrTitle = objOldDrop.pobjMasterConfig.pstrTitle
                    objDrop.pobjMasterConfig.pstrUserName = objOldDrop.pobjMasterConfig.pstrUserName
                End If

                'コードコントロールのフォーマット
                objDrop.pstrID = objOldDrop.pstrID
                objDrop.pstrInitial = objOldDrop.pstrInitial
                objDrop.pstrPreFixBack = objOldDrop.pstrPreFixBack
                objDrop.pstrPreFixFore = objOldDrop.pstrPreFixFore
                objDrop.pstrRW = objOldDrop.pstrRW
                objDrop.pstrTitle = objOldDrop.pstrTitle
                ' pstrValue is copied only when present, so a missing value in the old control is
                ' not passed to CopyObject and stays unassigned in the new one.
                If objOldDrop.pstrValue IsNot Nothing Then
                    objDrop.pstrValue = AdvFormEditor.Logic.FormCommon.clsSerializer.CopyObject( _
                    objOldDrop.pstrValue)
                End If

                objControl.pobjCtrl = objDrop

                '頭番コントロール
            Case GetType(FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlJobNo).Name
                Dim objJobNo As New AdvFormEditor.Entity.Control.clsCtrlJobNo()
                Dim objOldJobNo As FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlJobNo = _
                    CType(vobjTarget.pobjCtrl, FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlJobNo)

                ' Only the display members come from the old control itself. The numbering rules
                ' are not read from the control but rebuilt below from the old form's job-number
                ' settings.
                objJobNo.pstrID = objOldJobNo.pstrID
                objJobNo.pstrPreFixBack = objOldJobNo.pstrPreFixBack
                objJobNo.pstrPreFixFore = objOldJobNo.pstrPreFixFore
                objJobNo.pstrRW = objOldJobNo.pstrRW
                objJobNo.pstrTitle = objOldJobNo.pstrTitle

                '変換処理を追加
                Dim objJobNoSetting As FENDADEX.EV.AF.Form.JobNo.clsAdvFrmJobNoItem() = _
                    New FENDADEX.EV.AF.Form.JobNo.clsAdvFrmJobNoItem(1) {}
                ' The array was declared with upper bound 1, which gives two slots. Index 0 holds
                ' the prefix item and index 1 holds the automatic-number item. Trim removes
                ' surrounding spaces from the old form's pstrPrefixBefore, so " AB " becomes "AB".
                ' vobjOldForm and its pobjJobNo must be set, or this line throws.
                objJobNoSetting(0) = New FENDADEX.EV.AF.Form.JobNo.clsAdvFrmJobNoItem _
                    (clsAdvFrmJobNo.enumJobNumberType.Prefix, Trim(vobjOldForm.pobjJobNo.pstrPrefixBefore))
                objJobNoSetting(1) = New FENDADEX.EV.AF.Form.JobNo.clsAdvFrmJobNoItem _
                    (clsAdvFrmJobNo.enumJobNumberType.AutoJobNo)

                ' The settings object is created from the two items first and only then given the
                ' Insert timing. pblnConvertFlag is set to True in this branch and in no other
                ' case here.
                objJobNo.pobjJobNoSetting = New FENDADEX.EV.AF.Form.JobNo.clsAdvFrmJobNo(objJobNoSetting)
                objJobNo.pobjJobNoSetting.penumJobNoTimingType = clsAdvFrmJobNo.enumJobNoTimingType.Insert
                objJobNo.pblnConvertFlag = True

                objControl.pobjCtrl = objJobNo

                'ラベルコントロール
            Case GetType(FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlLabel).Name
                ' A label keeps only its ID, pstrRW and title; it has no prefix members to copy.
                Dim objLabel As New AdvFormEditor.Entity.Control.clsCtrlLabel()
                Dim objOldLabel As FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlLabel = _
                    CType(vobjTarget.pobjCtrl, FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlLabel)

                objLabel.pstrID = objOldLabel.pstrID
                objLabel.pstrRW = objOldLabel.pstrRW
                objLabel.pstrTitle = objOldLabel.pstrTitle

                objControl.pobjCtrl = objLabel

                'マスタ参照コントロール
            Case GetType(FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlMasterRefer).Name
                Dim objMaRef As New AdvFormEditor.Entity.Control.clsCtrlMasterRefer()
                Dim objOldMaRef As FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlMasterRefer = _
                    CType(vobjTarget.pobjCtrl, FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlMasterRefer)

                ' The refer type is cast between enums by underlying value, in the same way as the
                ' table view type of the code control.
                objMaRef.penumMasterReferType = CType(objOldMaRef.penumMasterReferType, Entity.Control.clsCtrlMasterRefer.enumMasterReferType)
                objMaRef.pintCtrlWidth = objOldMaRef.pintCtrlWidth
                If objOldMaRef.pobjMasterReferSetting IsNot Nothing Then
                    ' The setting is copied only when present. The result of CopyObject is cast
                    ' back to clsAdvFrmMaster, which throws InvalidCastException if CopyObject
                    ' returns an object of another type.
                    objMaRef.pobjMasterReferSetting = CType( _
                    AdvFormEditor.Logic.FormCommon.clsSerializer.CopyObject(objOldMaRef.pobjMasterReferSetting), _
                    Global.FENDADEX.EV.AF.Form.Master.clsAdvFrmMaster)
                End If
                objMaRef.pstrID = objOldMaRef.pstrID
                objMaRef.pstrPreFixBack = objOldMaRef.pstrPreFixBack
                objMaRef.pstrPreFixFore = objOldMaRef.pstrPreFixFore
                objMaRef.pstrReferButton = objOldMaRef.pstrReferButton
                objMaRef.pstrRW = objOldMaRef.pstrRW
                objMaRef.pstrTitle = objOldMaRef.pstrTitle

                objControl.pobjCtrl = objMaRef

                'ラジオボタングループコントロール
            Case GetType(FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlRadioGroup).Name
                Dim objRadio As New AdvFormEditor.Entity.Control.clsCtrlRadioGroup()
                Dim objOldRadio As FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlRadioGroup = _
                    CType(vobjTarget.pobjCtrl, FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlRadioGroup)

                ' The key ID counter is copied as is, next to the buttons whose pstrRadioKeyID
                ' values are copied below.
                objRadio.pintRadioKeyIDCount = objOldRadio.pintRadioKeyIDCount

                'ラジオボタンの情報コピー
                If Not objOldRadio.pobjRadio Is Nothing Then
                    ' ReDim sizes the new array to the old length. Three old buttons give
                    ' ReDim(2), which means indices 0 to 2. An empty old array gives ReDim(-1), a
                    ' zero-length array, and the loop body then does not run. If the old array is
                    ' Nothing, the new one is left unassigned.
                    ReDim objRadio.pobjRadio(objOldRadio.pobjRadio.Length - 1)
                    For intCount As Int32 = 0 To objOldRadio.pobjRadio.Length - 1
                        ' Each button gets a new instance, and only four members per button are
                        ' carried over.
                        objRadio.pobjRadio(intCount) = New Entity.Control.clsCtrlRadio()
                        objRadio.pobjRadio(intCount).pblnCarriageReturn = _
                            objOldRadio.pobjRadio(intCount).pblnCarriageReturn
                        objRadio.pobjRadio(intCount).pshtInitial = _
                            objOldRadio.pobjRadio(intCount).pshtInitial
                        objRadio.pobjRadio(intCount).pstrPreFixBack = _
                            objOldRadio.pobjRadio(intCount).pstrPreFixBack
                        objRadio.pobjRadio(intCount).pstrRadioKeyID = _
                            objOldRadio.pobjRadio(intCount).pstrRadioKeyID
                    Next
                End If

                objRadio.pshtInitial = objOldRadio.pshtInitial
                objRadio.pstrID = objOldRadio.pstrID
                objRadio.pstrRW = objOldRadio.pstrRW
                objRadio.pstrTitle = objOldRadio.pstrTitle

                objControl.pobjCtrl = objRadio

                '経路図コントロール
            Case GetType(FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlRouteFinder).Name
                Dim objRoute As New AdvFormEditor.Entity.Control.clsCtrlRouteFinder()
                Dim objOldRoute As FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlRouteFinder = _
                    CType(vobjTarget.pobjCtrl, FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlRouteFinder)

                ' The route control copies its button, target prefixes and comma flag along with
                ' the usual ID, prefix, pstrRW and title members.
                objRoute.pblnComma = objOldRoute.pblnComma
                objRoute.pstrButton = objOldRoute.pstrButton
                objRoute.pstrID = objOldRoute.pstrID
                objRoute.pstrPreFixBack = objOldRoute.pstrPreFixBack
                objRoute.pstrPreFixFore = objOldRoute.pstrPreFixFore
                objRoute.pstrRW = objOldRoute.pstrRW
                objRoute.pstrTargetBack = objOldRoute.pstrTargetBack
                objRoute.pstrTargetFore = objOldRoute.pstrTargetFore
                objRoute.pstrTitle = objOldRoute.pstrTitle

                objControl.pobjCtrl = objRoute

                'テキストエリアコントロール
            Case GetType(FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlTextArea).Name
                Dim objArea As New AdvFormEditor.Entity.Control.clsCtrlTextArea()
                Dim objOldArea As FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlTextArea = _
                    CType(vobjTarget.pobjCtrl, FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlTextArea)

                ' A text area carries IME, maximum length and row count as well as the common text
                ' members.
                objArea.pblnIME = objOldArea.pblnIME
                objArea.pintMaxLength = objOldArea.pintMaxLength
                objArea.pintRow = objOldArea.pintRow
                objArea.pstrID = objOldArea.pstrID
                objArea.pstrInitial = objOldArea.pstrInitial
                objArea.pstrPreFixBack = objOldArea.pstrPreFixBack
                objArea.pstrPreFixFore = objOldArea.pstrPreFixFore
                objArea.pstrRW = objOldArea.pstrRW
                objArea.pstrTitle = objOldArea.pstrTitle

                objControl.pobjCtrl = objArea

                'テキストコントロール
            Case GetType(FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlTextBox).Name
                Dim objBox As New AdvFormEditor.Entity.Control.clsCtrlTextBox()
                Dim objOldBox As FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlTextBox = _
                    CType(vobjTarget.pobjCtrl, FENDADEX.EV.AF.FormEditor.Convert.Entity.Control.clsCtrlTextBox)

                ' Width, length and comma settings are plain values and are copied before the
                ' optional initial-value object.
                objBox.pblnComma = objOldBox.pblnComma
                objBox.pblnIME = objOldBox.pblnIME
                objBox.pblnWidth = objOldBox.pblnWidth
                objBox.pintCtrlWidth = objOldBox.pintCtrlWidth
                objBox.pintMaxLength = objOldBox.pintMaxLength

                '初期値設定のコピー
                If objOldBox.pobjApplyInitialValue IsNot Nothing Then
                    ' The initial-value object is created only if the old control has one. Its
                    ' three enums are cast by underlying value, so the old and new enum
                    ' definitions must number their members the same way.
                    objBox.pobjApplyInitialValue = _
                    New AdvFormEditor.Entity.Control.Property.clsTextBoxInitialValue()
                    objBox.pobjApplyInitialValue.penumApplyAgentType = _
                        CType(objOldBox.pobjApplyInitialValue.penumApplyAgentType, FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyAgentType)
                    objBox.pobjApplyInitialValue.penumApplyInitialType = _
                        CType(objOldBox.pobjApplyInitialValue.penumApplyInitialType, FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType)
                    objBox.pobjApplyInitialValue.penumApplySectionChange = _
                        CType(objOldBox.pobjApplyInitialValue.penumApplySectionChange, FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplySectionChange)
                End If

                ' pshtCharKind, pshtDecimal and pshtGenre are Short codes copied numerically with
                ' no mapping.
                objBox.pshtCharKind = objOldBox.pshtCharKind
                objBox.pshtDecimal = objOldBox.pshtDecimal
                objBox.pshtGenre = objOldBox.pshtGenre
                objBox.pstrID = objOldBox.pstrID
                objBox.pstrInitial = objOldBox.pstrInitial
                objBox.pstrPreFixBack = objOldBox.pstrPreFixBack
                objBox.pstrPreFixFore = objOldBox.pstrPreFixFore
                objBox.pstrRW = objOldBox.pstrRW
                objBox.pstrTitle = objOldBox.pstrTitle

                objControl.pobjCtrl = objBox
        End Select

        ' Every path reaches this line except the placeholder branch, which returns early with its
        ' own wrapper.
        Return objControl
    End Function
#End Region

End Class
